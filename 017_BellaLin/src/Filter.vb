' Pairs an SQL predicate expression with an on/off flag that starts enabled.
Imports Sydadex.Sql

Namespace BellaLin
<SDL("FILTER", SerializationModes.Elements)> _
Public Class Filter
    Property [Enabled] As Boolean = True
    Property Predicate As Sydadex.Sql.IExpression
End Class

End Namespace
