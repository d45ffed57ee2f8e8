''' <summary>
''' Wraps a predicate list: the bare predicate in SQL mode, or " FILTER (...)" with a leading space
''' otherwise.
''' </summary>
Friend Class TableFilter
    Inherits ScriptNode
    Friend ReadOnly Predicate As PredicateList

    Sub New(predicado As PredicateList)
        Me.Predicate = predicado
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        Dim cadena = Me.Predicate.Code(config)

        If config.IsSql Then
            Return cadena
        Else
            Return $" FILTER ({cadena})"
        End If
    End Function

End Class
