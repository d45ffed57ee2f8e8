Imports Sydadex.Sql

''' <summary>
''' Members read off the classes that implement it.
''' </summary>
Public Interface IApiCatalogDefinitionBase
    Property Name As String
End Interface
