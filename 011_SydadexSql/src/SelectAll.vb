''' <summary>
''' Singleton marker meaning all values; its text form is the SELECT_ALL literal.
''' </summary>
Public NotInheritable Class SelectAll

  Public Const Literal As String = "SELECT_ALL"
  Public Shared ReadOnly Value As New SelectAll
  Public Shared ReadOnly Description As String = "Todos"

  ''' <summary>
  ''' The private constructor keeps Value as the sole instance.
  ''' </summary>
  Private Sub New()
  End Sub

  Public Overrides Function ToString() As String
    Return Literal.ToString
  End Function

End Class
