Imports Sydadex.Sql

''' <summary>
''' Catalog contract shared by CommonCatalog, CubeCatalog and ReportCatalog: the Sql ICatalog plus the
''' settings those classes implement as ICommonCatalog members. A catalog file (DATABASE) holds those
''' settings too, so the SDL name stands here as on ICatalog.
''' </summary>
<SDL("DATABASE")>
Public Interface ICommonCatalog
    Inherits ICatalog, IDocumentableTreeItemContainer

    Property DefaultFilterTypeForColumns As FilterType
    Property TableFilter As String
    Property DefaultLanguage As Languages
    Property SecondaryLanguages As IEnumerable(Of Languages)
    Property Parameters As IEnumerable(Of Parameter)
    Sub OnParametersUpdated(updatedParameters As IEnumerable(Of Parameter))
    Property DocumentationUrl As Uri
    Property DocumentationLocation As IDirectoryLocation
    Property ServerEndpoints As ServerEndpoints
    Property ConnectionMode As ConnectionMode
    Property CustomConnection As IDataSource
    Property MakeDirectConnection As Boolean
    Property ApiEnabled As Boolean
    Property ApiResourceRoot As IApiResource
    Property Routines As IEnumerable(Of Routine)
    Property LocalAuthenticationMode As SydadexAuthenticationMode
    Property ShowWarningMessage As Boolean
    Property WarningMessage As ApplicationMessageDefinition
    Property User As AuthenticatedUser
    Property Views As IEnumerable(Of CatalogViewBase)
End Interface
