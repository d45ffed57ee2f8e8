' Adds a Location string to the base API catalog definition contract.
#Region "Imports"

Imports System.Xml.Serialization
Imports Sydadex.Sql

#End Region

<SDL("API CATALOG DEFINITION")>
Public Interface IApiCatalogDefinition
    Inherits IApiCatalogDefinitionBase
    Property Location As String
End Interface
