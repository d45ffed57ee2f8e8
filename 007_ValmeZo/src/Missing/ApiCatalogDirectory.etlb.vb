Imports Sydadex.Sql

''' <summary>
''' A folder in an API service's catalog list: the catalog definitions (and folders) it groups.
''' </summary>
Public Interface IApiCatalogDirectory
    Inherits IApiCatalogDefinitionBase
    Property Items As List(Of IApiCatalogDefinitionBase)
End Interface

Public Class ApiCatalogDirectory
    Implements IApiCatalogDirectory

    Public Property Name As String Implements IApiCatalogDefinitionBase.Name
    Public Property Items As List(Of IApiCatalogDefinitionBase) Implements IApiCatalogDirectory.Items

End Class
