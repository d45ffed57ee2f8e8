' Copies tables from a SQL Server DataSource into TargetSchemaName on the target connection. For
' each entry of Tables it chooses between a query-based BulkOdbcAction and a BulkTableAction.
' Invoke creates the target schema and then runs the sub-actions that CreateActions yields, one
' after another or up to MaxDegreeOfParallelism at a time. CleanMode defaults to Drop here, where
' the ODBC variant defaults to None.
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

<SDL("BULK SQL SERVER"), CategoryAttribute("Importación y exportación")>
<Obsolete("Se eliminará")>
Public Class BulkSqlServerDatabaseAction
    Inherits EngineAction
    Implements IBulkAction, HiddenFeature

    Public Property TargetConnection As IDataSource
    Public Property CleanMode As CleanTableMode = CleanTableMode.Drop Implements IBulkAction.CleanMode
    Public Property DataSource As DatasourceSqlServer
    Public Property Dialect As SqlDialect = SqlDialect.None
    Public Property CommandTimeout As Integer = 30 Implements IBulkAction.CommandTimeout

    ''' <summary>
    ''' Esquema destino donde insertar las tablas
    ''' </summary>
    <ObsoleteName("TargetSchema")>
    Public Property TargetSchemaName As String = "sql"

    ''' <summary>
    ''' Indica si hay que ir al siguiente proceso en caso de que no haya ninguna fila en la tabla origen de Coincidencias
    ''' </summary>
    Public Property SkipEmptyTables As Boolean = False Implements IBulkAction.SkipEmptyTables
    Public Property CreateIfNotExists As Boolean = True Implements IBulkAction.CreateIfNotExists

    Public Property Tables As IEnumerable(Of String)

    ''' <summary>
    ''' Ejecutar esta tarea en paralelo
    ''' </summary>
    Public Property ParallelExecution As Boolean = False
    Public Property MaxDegreeOfParallelism As Integer = 10
    Public Overrides Sub Invoke(engine As EngineContext)
        ' The configured TargetConnection is used when set; otherwise the engine's connection is
        ' used.
        Dim cnn = TargetConnection.IfIsNull(engine.Connection)

        ' Schema names are filtered through Distinct, SkipNulls and SkipEmpties, so a Nothing or
        ' empty TargetSchemaName creates no schema at all.
        Dim schemas As New List(Of String) From {TargetSchemaName}

        ' The check runs before any schema is created, so a missing list throws without touching
        ' the database.
        If Tables Is Nothing Then Throw New SydadexException(Language.Literals.TablesToLoadNotSpecified)

        For Each schema In schemas.Distinct.SkipNulls.SkipEmpties
            cnn.CreateSchemaIfNotExist(schema, engine)
        Next
        Me.ExecuteSubActions(Me.SubActions, MaxDegreeOfParallelism, ParallelExecution, engine)
    End Sub
    Public Property Parameters As IEnumerable(Of IQueryStatement) Implements IBulkAction.Parameters
    Public ReadOnly Property SourceConnection As IDataSource Implements IBulkAction.SourceConnection
        Get
            ' Returns the configured DataSource instance itself; the Dialect property is not
            ' applied to it here.
            Return DataSource
        End Get
    End Property
    Protected Overrides Iterator Function CreateActions() As IEnumerable(Of EngineAction)
        For Each tbl In Tables
            ' A SELECT entry is loaded through BulkOdbcAction, with the target named after
            ' TargetSchemaName and the alias of its first table.
            If tbl.IsValidSelect Then
                Dim tableAlias = tbl.ToQueryStatement(Nothing).Cast(Of IQueryStatement).FirstTableAliasName
                Dim targetName = $"{TargetSchemaName}.{tableAlias.EncorchetaSiToca()}"
                Yield New BulkOdbcAction(Me, tbl, targetName) With {.TargetConnection = Me.TargetConnection}
            Else
                ' A plain name is parsed into schema and name. An empty source schema becomes
                ' Nothing through NullIfEmpty, and the target keeps the source table name under
                ' TargetSchemaName. For example, a source table Ventas lands as table Ventas in
                ' schema sql by default.
                Dim ident = tbl.ToTableIdentifier(Nothing)
                Yield New BulkTableAction(Me) With {
                    .TargetConnection = Me.TargetConnection,
                    .SchemaName = ident.Schema.NullIfEmpty,
                    .TableName = ident.Name,
                    .TargetSchemaName = TargetSchemaName,
                    .TargetTableName = ident.Name
                }
            End If
        Next
    End Function
End Class
