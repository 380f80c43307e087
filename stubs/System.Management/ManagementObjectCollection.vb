' Stand-in for Windows' WMI and System.Management: the instances that a query returns.
Namespace System.Management
''' <summary>
''' Unlike the System.Management class, this stub is not disposable and enumerates generically.
''' </summary>
Public Class ManagementObjectCollection
    Implements IEnumerable(Of ManagementObject)

    Private ReadOnly Items As List(Of ManagementObject)

    Friend Sub New(ByVal Items As List(Of ManagementObject))
        Me.Items = Items
    End Sub

    Public Function GetEnumerator() As IEnumerator(Of ManagementObject) Implements IEnumerable(Of ManagementObject).GetEnumerator
        Return Items.GetEnumerator
    End Function

    Private Function GetObjectEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return Items.GetEnumerator
    End Function
End Class
End Namespace
