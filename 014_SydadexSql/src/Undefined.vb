''' <summary>
''' Singleton marker for an undefined value, with literals for undefined, NULL and NOT NULL.
''' </summary>
Public NotInheritable Class Undefined
    Public Const Literal = "UNDEFINED"
    Public Const NullLiteral = "NULL"
    Public Const NotNullLiteral = "NOT NULL"
    Public Shared ReadOnly Value As New Undefined
    Private Sub New()
    End Sub
End Class
