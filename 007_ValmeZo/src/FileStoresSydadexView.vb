Imports Sydadex.Sql

' A set of views to query metadata of Sydadex components that are part of the engine context (dialects, connections, catalogs, joins...)
''' <summary>
''' A view that provides access to file store information, including its name, type and description.
''' 
''' The view is designed to provide a quick overview of the file stores available in the project.
''' 
''' If the engine context or its environment is not available, returns an empty table.
''' 
''' </summary>
<Name("Sydadex$file_stores")>
Friend Class FileStoresSydadexView
    Inherits DataTableCronoView
    Implements MetadataProjectSydadexView, StableSydadexView


    ''' <summary>
    ''' The name of the view in the Sydadex Metadata system.
    ''' </summary>
    Public Const ViewName As String = "sydadex.file_stores"

    ''' <summary>
    ''' The name of the column that stores the unique name of the file store.
    ''' </summary>
    Public Const FileStoreNameColumnName As String = "file_store_name"

    ''' <summary>
    ''' The name of the column that stores the type of the file store.
    ''' </summary>
    Public Const FileStoreTypeColumnName As String = "file_store_type"

    ''' <summary>
    ''' The name of the column that stores the description of the file store.
    ''' </summary>
    Public Const DescriptionColumnName As String = "description"
    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    ''' <summary>
    ''' EmptyTable builds a new DataTable on every read, so no call shares rows with another.
    ''' </summary>
    Public Overrides ReadOnly Property EmptyTable As DataTable
        Get

            Dim result As New DataTable()
            result.AddColumn(Of String)(FileStoreNameColumnName)
            result.AddColumn(Of String)(FileStoreTypeColumnName)
            result.AddColumn(Of String)(DescriptionColumnName)

            Return result

        End Get
    End Property

    Public Overrides Function Table(context As TranspileContext) As DataTable
        Dim ctx = CType(context.EngineContext, EngineContext)
        Dim result = EmptyTable
        ' A null engine context, environment or file store list leaves the table with columns and
        ' no rows.
        For Each fileStore In (ctx?.Environment?.FileStores).EmptyIfNull()
            ' The type column comes from the runtime class of each file store, so every store
            ' class shows its own name. Values follow the EmptyTable column order.
            result.Rows.Add(fileStore.Name, fileStore.GetType.HumanName, fileStore.Description)
        Next
        Return result
    End Function


End Class
