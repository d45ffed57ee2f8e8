Imports Sydadex.Sql

''' <summary>
''' A view that provides access to catalog information, including its name, GUID, and counts of business items, tables and joins.
''' 
''' The view is designed to provide a quick overview of the catalog structure, allowing users to see how many business items and tables are associated with each catalog.
''' 
''' If the engine context is not available, returns an empty table.
''' 
''' </summary>
<Name("Sydadex$Catalogs")>
Friend Class CatalogsSydadexView
    Inherits DataTableCronoView
    Implements MetadataProjectSydadexView, StableSydadexView


    ''' <summary>
    ''' The name of the view in the Sydadex Metadata system.
    ''' </summary>
    Public Const ViewName As String = "sydadex.catalogs"

    ''' <summary>
    ''' The name of the column that stores the unique name of the catalog.
    ''' </summary>
    Public Const CatalogNameColumnName As String = "catalog_name"

    ''' <summary>
    ''' The name of the column that stores the unique identifier of the catalog.
    ''' </summary>
    Public Const GuidColumnName As String = "guid"

    ''' <summary>
    ''' The name of the column that stores the count of business items in the catalog.
    ''' </summary>
    Public Const BusinessItemCountColumnName As String = "business_item_count"

    ''' <summary>
    ''' The name of the column that stores the count of tables in the catalog.
    ''' </summary>
    Public Const TableCountColumnName As String = "table_count"

    ''' <summary>
    ''' The name of the column that stores the count of joins in the catalog.
    ''' </summary>
    Public Const JoinCountColumnName As String = "join_count"
    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    ''' <summary>
    ''' Every column is declared as String, including the three counts, and the row values in Table
    ''' must follow this column order.
    ''' </summary>
    Public Overrides ReadOnly Property EmptyTable As DataTable
        Get

            Dim result As New DataTable()
            result.AddColumn(Of String)(CatalogNameColumnName)
            result.AddColumn(Of String)(GuidColumnName)
            result.AddColumn(Of String)(BusinessItemCountColumnName)
            result.AddColumn(Of String)(TableCountColumnName)
            result.AddColumn(Of String)(JoinCountColumnName)

            Return result

        End Get
    End Property

    ''' <summary>
    ''' EmptyTable builds a new DataTable on every read, so each call fills its own table.
    ''' </summary>
    Public Overrides Function Table(context As TranspileContext) As DataTable
        Dim result = EmptyTable
        Dim ctx = CType(context.EngineContext, EngineContext)
        ' A null engine context or catalog list leaves the table with columns and no rows.
        For Each catalog In (ctx?.Catalogs).EmptyIfNull()
            ' The values follow the EmptyTable column order: name, guid, then business item, table
            ' and join counts.
            result.Rows.Add(catalog.Name, catalog.Guid, catalog.AllBusinessItems.Count, catalog.Tables.Count, catalog.Joins.Count)
        Next
        Return result
    End Function


End Class
