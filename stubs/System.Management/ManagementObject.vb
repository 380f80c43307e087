' Stand-in for Windows' WMI and System.Management: one instance of a class in the WMI_REPOSITORY file.
Namespace System.Management
Public Class ManagementObject
    Friend ReadOnly ClassName As String
    Friend ReadOnly Properties As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

    Friend Sub New(ByVal ClassName As String)
        Me.ClassName = ClassName
    End Sub

    ''' <summary>
    ''' The property's value, or Nothing where the instance has none.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Name As String) As Object
        Get
            Dim Value As Object = Nothing
            Properties.TryGetValue(Name, Value)
            Return Value
        End Get
    End Property
End Class
End Namespace
