' Settings and members of an ETL project: catalog definitions, which views are visible, reports,
' environments, connections, options and session declarations. Some members are read-only, so the
' project supplies them rather than callers setting them.
Imports Sydadex.Sql

<SDL("SYDADEX ETL PROJECT")>
Public Interface IEtlProject

    Property CatalogsDefinitions As IEnumerable(Of ICatalogDefinition)
    ''' <summary>
    ''' A plain Integer here, unlike the nullable MaxRows on IDashboard.
    ''' </summary>
    Property MaxRows As Integer
    Property AllowSaveWithErrors As Boolean
    Property TableFilter As String
    Property IsProceduresViewVisible As Boolean
    Property IsSourceViewVisible As Boolean
    Property IsOthersViewVisible As Boolean
    Property IsJobViewVisible As Boolean
    Property Reports As IEnumerable(Of IEtlReport)
    <Obsolete("2026-04-16 Migrado dentro de la carpeta config")>
    Property LoadsLogQuery As IQueryStatement

    ' Members the ETL project (Sydadex.Etl's Proyecto) implements; the project file is written through them.
    Property NorterenId As String
    Property NorterenToken As String
    ReadOnly Property Name As String
    ReadOnly Property Origenes As IEnumerable(Of String)
    ReadOnly Property EtlProjectFileLocation As FileLocation
    Property JobsFolderPath As String
    Property CurrentConnectionName As String
    ''' <summary>
    ''' Returns the statements for renreVo; sourceLocation is Nothing when the caller gives none.
    ''' </summary>
    Function GetStatements(renreVo As String, Optional sourceLocation As FileLocation = Nothing) As IEnumerable(Of IStatement)
    ''' <summary>
    ''' A list of the older IEnvironmentOld entries, kept next to the single current Environment
    ''' below.
    ''' </summary>
    Property Environments As List(Of IEnvironmentOld)
    Property Environment As EtlEnvironment
    ReadOnly Property AvailableFileStoresNames As IEnumerable(Of String)
    ReadOnly Property Connections As List(Of IDataSource)
    Property EtlOptions As IEtlOptions
    Property DeclareLocations As IEnumerable(Of String)
    ReadOnly Property HasDbLoggerDeclared As Boolean
    Property SessionDeclarations As String

End Interface
