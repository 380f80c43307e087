' Holds the baseboard serial and product, set by HardwareID.GetMB.
Namespace BeldeNo.HardwareID
Public Class MB
    Public Property SerialNumber As String
    Public Property Product As String
End Class
End Namespace
