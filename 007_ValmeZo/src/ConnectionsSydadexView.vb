Imports Sydadex.Sql

''' <summary>
''' A view that provides access to database connection information, including its name, dialect, and type.
''' 
''' The view is designed to provide a quick overview of the database connections available in the project.
''' 
''' If the engine context or its environment is not available, returns an empty table.
''' 
''' </summary>
<Name("Sydadex$Connections")>
Friend Class ConnectionsSydadexView
    Inherits DataTableCronoView
    Implements MetadataProjectSydadexView, StableSydadexView


    ''' <summary>
    ''' The name of the view in the Sydadex Metadata system.
    ''' </summary>
    Public Const ViewName As String = "sydadex.connections"

    ''' <summary>
    ''' The name of the column that stores the unique name of the connection.
    ''' </summary>
    Public Const ConnectionNameColumnName As String = "connection_name"

    ''' <summary>
    ''' The name of the column that stores the SQL dialect of the connection.
    ''' </summary>
    Public Const SqlDialectColumnName As String = "sql_dialect"

    ''' <summary>
    ''' The name of the column that stores the type of the connection (e.g., Npgsql, SqlClient, etc.).
    ''' </summary>
    Public Const ConnectionTypeColumnName As String = "connection_type"

    ''' <summary>
    ''' The name of the column that stores whether the connection is the default connection for the project.
    ''' </summary>
    Public Const IsDefaultConnectionColumnName As String = "is_default_connection"
    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    Public Overrides ReadOnly Property EmptyTable As DataTable
        Get

            Dim result As New DataTable()
            result.AddColumn(Of String)(ConnectionNameColumnName)
            result.AddColumn(Of String)(SqlDialectColumnName)
            result.AddColumn(Of String)(ConnectionTypeColumnName)
            ' is_default_connection is the only non-String column.
            result.AddColumn(Of Boolean)(IsDefaultConnectionColumnName)

            Return result

        End Get
    End Property

    Public Overrides Function Table(context As TranspileContext) As DataTable
        Dim result = EmptyTable
        Dim ctx = CType(context.EngineContext, EngineContext)
        ' A null engine context, environment or connection list gives an empty sequence and a
        ' table without rows.
        Dim connections = (ctx?.Environment?.Connections).EmptyIfNull
        For Each connection In connections
            ' The environment is read here without null checks. The loop body runs only when the
            ' connection list is non-empty, which requires both the engine context and its
            ' environment to be set.
            Dim isDefault = connection.Name.EsEquivalente(context.EngineContext.Environment.DefaultConnectionName)
            ' The dialect is stored as its ToString text and the type as the runtime class's
            ' HumanName. Values follow the EmptyTable column order.
            result.Rows.Add(connection.Name, connection.Dialect.ToString, connection.GetType.HumanName, isDefault)
        Next
        Return result
    End Function


End Class
