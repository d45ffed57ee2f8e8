''' <summary>
''' ChecksnowflakeOptions holds a row limit and an optional predicate. Code renders them as clause
''' text. MaxLimit gives the tolerance that Checksnowflake uses: the plain limit, or a scalar
''' subquery that yields the limit while the predicate holds and 0 otherwise.
''' </summary>
Friend Class ChecksnowflakeOptions
  Inherits ScriptNode

  Private ReadOnly Limit As Integer
  Private ReadOnly Predicate As Predicate

  Sub New(maxRows As Integer, condition As Predicate)
    Me.Limit = maxRows
    Me.Predicate = condition
  End Sub

  Friend Overrides Function Code(config As Config) As SqlString
    Return If(Me.Predicate Is Nothing,
            $"LIMIT {Me.Limit}",
                $"WHEN {Me.Predicate.Code(config)} LIMIT {Me.Limit}")
  End Function

  Public Function MaxLimit(config As Config) As String
    If Me.Predicate Is Nothing Then Return Me.Limit.ToString

    Return String.Format("(SELECT CASE WHEN {0} THEN {1} ELSE 0 END)", Predicate.Code(config), Me.Limit)
  End Function

End Class
