''' CHECK SNOWFLAKE OPTION
Class ChecksnowflakeOptions
    Inherits ScriptNode
    Private ReadOnly Limit As Integer, Predicate As Predicate
    Sub New(limit%, predicate As Predicate)
        Me.Limit = limit
        Me.Predicate = predicate
    End Sub
    ''' Ej.: WHEN [Predicate] LIMIT [Limit]
    Friend Overrides Function Code(config As Config) As SqlString
        If Me.Predicate Is Nothing Then Return $"LIMIT {Limit}"
        Return $"WHEN {Predicate.Code(config)} LIMIT {Limit}"
    End Function
    Public Function MaxLimit(config As Config) As String
        'El límite máximo aceptable por el control e integridad de datos.
        If Me.Predicate Is Nothing Then Return CStr(Limit)
        ' When the predicate is false the tolerated difference becomes 0, so only an exact row
        ' count passes the check.
        Return $"(SELECT CASE WHEN {Predicate.Code(config)} THEN {Limit} ELSE 0 END)"
    End Function

End Class
