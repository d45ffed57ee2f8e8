' Predicate that offers a set of options, each of which is itself a predicate base.
Imports Sydadex.Sql

<SDL("QUERY SELECTOR PREDICATE", Sydadex.Sql.SerializationModes.Detailed)>
Public Interface IQuerySelectorPredicate
    Inherits IQueryPredicateBase

    Property Options As IEnumerable(Of IQueryPredicateBase)

End Interface
