' Holds one disk's model, interface, media type and byte-swapped serial from GetHD.
Namespace BeldeNo.HardwareID
Public Class HD
    Public Property Model As String
    Public Property InterfaceType As String
    Public Property MediaType As String
    Public Property SerialNumber As String
End Class
End Namespace
