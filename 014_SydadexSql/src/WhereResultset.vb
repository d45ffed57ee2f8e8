
''' <summary>
''' Wraps a predicate list as a result set, rendered as a bare WHERE clause or as a FROM-less
''' one-row select filtered by the predicate, depending on the config flag.
''' </summary>
Friend Class WhereResultset : Inherits ResultSet
  Friend ReadOnly Predicate As PredicateList

  Public Sub New(predicate As PredicateList)
    Me.Predicate = predicate
  End Sub

  Public Overrides Function BaseQuery(config As Config) As SqlString
    If config.IsRenreVo Then
      Return $"WHERE ({Predicate.Code(config)})"
    Else
      ' Without FROM, this select yields one row when the predicate holds and none otherwise.
      Return $"(SELECT NULL __x WHERE {Predicate.Code(config)})"
    End If

  End Function

  Public Overrides ReadOnly Property DefaultTableAlias As String
    Get
      ' When Location is Nothing, the null-conditional interpolates as nothing, leaving only the
      ' "_a_" prefix.
      Return $"_a_{Predicate.Location?.LineNumber}"
    End Get
  End Property
End Class
