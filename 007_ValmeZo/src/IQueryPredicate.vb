' A single comparison built from a left-hand expression, optional predicates on that left part,
' and right-hand expressions, which are left out when empty.
Imports Sydadex.Sql

<SDL("QUERY PREDICATE", Sydadex.Sql.SerializationModes.Detailed)>
<SerializationPriority(Sydadex.Sql.SerializationPriorities.Highest)>
Public Interface IQueryPredicate
    Inherits IQueryPredicateBase

    Property LeftPart As Sql.IExpression
    Property LeftPartPredicates As IEnumerable(Of IQueryPredicateBase)

    <DontSerializeEmpty>
    Property Expressions As IEnumerable(Of Sql.IExpression)

End Interface
