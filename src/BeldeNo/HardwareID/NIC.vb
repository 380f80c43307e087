' Holds one adapter's description, MAC and maker, filled by HardwareID.GetNIC.
Namespace BeldeNo.HardwareID
Public Class NIC
    Public Property Description As String
    Public Property MAC As String
    Public Property Manufacturer As String
End Class
End Namespace
