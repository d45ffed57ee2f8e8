Imports Sydadex.Sql

<SDL("SYDADEX ETL PROJECT")>
Public Interface IEtlProject

    Property CatalogsDefinitions As IEnumerable(Of ICatalogDefinition)
    ''' <summary>
    ''' Here MaxRows is a plain Integer, unlike the nullable IDashboard.MaxRows.
    ''' </summary>
    Property MaxRows As Integer
    Property AllowSaveWithErrors As Boolean
    Property TableFilter As String
    Property IsProceduresViewVisible As Boolean
    Property IsSourceViewVisible As Boolean
    Property IsOthersViewVisible As Boolean
    Property IsJobViewVisible As Boolean
    Property Reports As IEnumerable(Of IEtlReport)
    ''' <summary>
    ''' Obsolete makes every use a compiler warning, but implementations must still provide this
    ''' member.
    ''' </summary>
    <Obsolete("2026-04-16 Migrado dentro de la carpeta config")>
    Property LoadsLogQuery As IQueryStatement

End Interface
