''' <summary>
''' Singleton marker for an undefined value, with the literal texts for undefined, null and not
''' null.
''' </summary>
Public NotInheritable Class Undefined

  Public Const Literal As String = "UNDEFINED"
  Public Const NullLiteral As String = "NULL"
  Public Const NotNullLiteral As String = "NOT NULL"
  Public Shared ReadOnly Value As New Undefined

  Private Sub New()
  End Sub

End Class
