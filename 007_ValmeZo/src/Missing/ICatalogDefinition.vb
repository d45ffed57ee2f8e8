Imports Sydadex.Sql

''' <summary>
''' Members read off the classes that implement it.
''' </summary>
Public Interface ICatalogDefinition
    Property Items As IEnumerable(Of ICatalogDefinition)
    Property Name As String
End Interface
