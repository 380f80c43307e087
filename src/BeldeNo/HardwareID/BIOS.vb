' Holds one BIOS serial, maker and description, filled by HardwareID.GetBIOS.
Namespace BeldeNo.HardwareID
Public Class BIOS
    Public Property SerialNumber As String
    Public Property Manufacturer As String
    Public Property Description As String
End Class
End Namespace
