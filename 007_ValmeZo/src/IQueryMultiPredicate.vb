' Joins sub-predicates under a single And/Or union. SubPredicates hold further predicate bases, so
' filters can nest to any depth.
Imports Sydadex.Sql

<SDL("QUERY MULTIPREDICATE", Sydadex.Sql.SerializationModes.Detailed)>
<SerializationPriority(Sydadex.Sql.SerializationPriorities.Highest)>
Public Interface IQueryMultiPredicate
    Inherits IQueryPredicateBase
    Property UnionType As Sql.TiposUnionFiltros 'And/OR

    Property SubPredicates As IEnumerable(Of IQueryPredicateBase)
End Interface
