' Stand-in for Windows' WMI and System.Management: runs a WQL query over the repository file named
' in WMI_REPOSITORY, where a line "[ClassName]" starts an instance and "Name = Value" sets a property.
Namespace System.Management
Public Class ManagementObjectSearcher
    Private ReadOnly Query As String
    Private Tokens As List(Of String)
    Private Position As Integer

    Public Sub New(ByVal Query As String)
        Me.Query = Query
    End Sub

    ''' <summary>
    ''' The instances of the class after FROM for which the WHERE clause is true; the select list is
    ''' ignored and instances come back whole.
    ''' </summary>
    Public Function [Get]() As ManagementObjectCollection
        Dim Path As String = Environment.GetEnvironmentVariable("WMI_REPOSITORY")
        If String.IsNullOrEmpty(Path) OrElse Not IO.File.Exists(Path) Then
            Throw New IO.FileNotFoundException("WMI_REPOSITORY names no repository file: " & Path)
        End If

        Tokens = Regex.Matches(Query, "'[^']*'|<>|[()]|[^\s()<>']+").Select(Function(M) M.Value).ToList
        Dim From As Integer = Tokens.FindIndex(Function(T) UCase(T) = "FROM")
        Dim Result As New List(Of ManagementObject)
        For Each Item In Load(Path)
            If UCase(Item.ClassName) <> UCase(Tokens(From + 1)) Then Continue For
            ' Tokens(From + 2), where there is one, is WHERE.
            Position = From + 3
            If Tokens.Count = From + 2 OrElse Condition(Item) Then Result.Add(Item)
        Next
        Return New ManagementObjectCollection(Result)
    End Function

    Private Shared Function Load(ByVal Path As String) As List(Of ManagementObject)
        Dim Items As New List(Of ManagementObject)
        For Each Line As String In IO.File.ReadLines(Path)
            Line = Line.Trim
            If Line = "" OrElse Line.StartsWith("#") Then Continue For
            If Line.StartsWith("[") AndAlso Line.EndsWith("]") Then
                Items.Add(New ManagementObject(Line.Substring(1, Line.Length - 2).Trim))
            ElseIf Line.Contains("=") Then
                Dim EqualSign As Integer = Line.IndexOf("="c)
                Items(Items.Count - 1).Properties(Line.Substring(0, EqualSign).Trim) = Line.Substring(EqualSign + 1).Trim
            End If
        Next
        Return Items
    End Function

    ' Condition: Term {AND Term}
    Private Function Condition(ByVal Item As ManagementObject) As Boolean
        Dim Result As Boolean = Term(Item)
        While Position < Tokens.Count AndAlso UCase(Tokens(Position)) = "AND"
            Position += 1
            Result = Term(Item) And Result
        End While
        Return Result
    End Function

    ' Term: "(" Condition ")" | Name IS NOT NULL | Name <> 'text'; as in WQL, a comparison with a
    ' property that is Nothing is not true.
    Private Function Term(ByVal Item As ManagementObject) As Boolean
        If Tokens(Position) = "(" Then
            Position += 1
            Dim Result As Boolean = Condition(Item)
            Position += 1
            Return Result
        End If

        Dim Value As Object = Item(Tokens(Position))
        Select Case UCase(Tokens(Position + 1))
            Case "IS"
                Position += 4
                Return Value IsNot Nothing
            Case "<>"
                Dim Text As String = Tokens(Position + 2).Trim("'"c)
                Position += 3
                Return Value IsNot Nothing AndAlso Not String.Equals(Value.ToString, Text, StringComparison.OrdinalIgnoreCase)
            Case Else
                Throw New NotSupportedException("WQL operator not supported: " & Tokens(Position + 1))
        End Select
    End Function
End Class
End Namespace
