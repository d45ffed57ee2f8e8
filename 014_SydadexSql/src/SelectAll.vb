Public NotInheritable Class SelectAll
    Public Const Literal = "SELECT_ALL"
    Public Shared ReadOnly Value As New SelectAll
    Public Shared ReadOnly Description As String = "Todos"
    ''' <summary>
    ''' The private constructor leaves Value as the only instance, so marker checks can compare
    ''' references.
    ''' </summary>
    Private Sub New()
    End Sub
    Public Overrides Function ToString() As String
        Return Literal.ToString
    End Function
End Class
