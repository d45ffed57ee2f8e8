''' <summary>
''' Produces the clause that follows ALTER DATABASE: either a collation's code, or SET with a
''' parameter, an optional value and an optional WITH termination, ended by a semicolon.
''' </summary>
Friend Class DatabaseAlteration
  Inherits ScriptNode

  Private ReadOnly DataBaseParameter As DatabaseParameterName
  Private ReadOnly Value As String
  Private ReadOnly Termination As Termination

  Private ReadOnly Collation As Collation

  Public Sub New(collation As Collation)
    Me.Collation = collation
  End Sub

  Public Sub New(dbParam As DatabaseParameterName, value As String, termination As Termination)
    DataBaseParameter = dbParam
    Me.Value = value
    Me.Termination = termination
  End Sub

  Friend Overrides Function Code(config As Config) As SqlString
    ' A collation takes priority; the SET fields are not used in that case.
    If Me.Collation IsNot Nothing Then Return Me.Collation.Code(config)
    Dim dbParam = CStr(DataBaseParameter.Code(config))
    Dim codes As New List(Of String) From {"SET", dbParam}
    ' An empty or Nothing value is left out rather than written as a blank word.
    If Not Value.IsNullOrEmpty Then
      codes.Add(Value)
    End If
    If Termination <> Termination.None Then
      codes.Add($"WITH {Termination.DescriptionAttribute}")
    End If
    ' Example: a parameter coded X with value ON and no termination gives "SET X ON;".
    Return codes.JoinSpace & ";"
  End Function

End Class
