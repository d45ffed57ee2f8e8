' Contract for a cube: its identifier, source catalog file, data source, tree of items and the
' predicates that filter it.
Imports System.Collections.Generic
Imports Sydadex.Sql

<SDL("CUBE")>
Public Interface ICube
    Property Guid As String
    Property SourceCatalogLocation As FileInfoLocation
    Property Connection As IDataSource
    Property CubeItems As List(Of ICubeItem)
    Property Predicates As ISydadexConsulta
    Property CubePredicates As IEnumerable(Of IQueryPredicateBase)

End Interface
