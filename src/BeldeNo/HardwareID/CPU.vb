' Holds one processor's ID, description and maker, filled by HardwareID.GetCPU.
Namespace BeldeNo.HardwareID
Public Class CPU
    Public Property ProcessorID As String
    Public Property Description As String
    Public Property Manufacturer As String
End Class
End Namespace
