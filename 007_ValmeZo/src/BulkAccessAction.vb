' Imports the tables of a Microsoft Access file into a schema of the engine's connection. Invoke
' first ensures TargetSchema exists and then runs the sub-actions that CreateActions yields. There
' is one BulkOdbcAction per table listed by Tables, each reading from SourceConnection and
' targeting TargetSchema.
Imports System.IO
Imports Sydadex.Sql

<SDL("BULK ACCESS")> <Category("Importación y exportación")> _
Public Class BulkAccessAction
    Inherits EngineAction
    Implements IBulkAction, HiddenFeature

    Public Property CleanMode As CleanTableMode = CleanTableMode.None Implements IBulkAction.CleanMode
    Public Property CreateIfNotExists As Boolean = True Implements IBulkAction.CreateIfNotExists
    Public Property Driver As String = "{Microsoft Access Driver (*.mdb, *.accdb)}"
    Property AccessFile As FileInfo
    Public Property TargetSchema As String = "access"
    Public Property CommandTimeout As Integer = 30 Implements IBulkAction.CommandTimeout
    Property ExcludeTables As New List(Of String)
    Public Property SkipEmptyTables As Boolean Implements IBulkAction.SkipEmptyTables

    Public Overrides Sub Invoke(engine As EngineContext)
        ' The schema must exist before the sub-actions create or fill tables inside it.
        engine.Connection.CreateSchemaIfNotExist(TargetSchema, engine)

        For Each Item In SubActions()
            engine.Execute(Item)
        Next
    End Sub

    Public Property Parameters As IEnumerable(Of IQueryStatement) Implements IBulkAction.Parameters
    Public ReadOnly Property SourceConnection As IDataSource Implements IBulkAction.SourceConnection
        Get
            ' A new generic data source is built on every read from Driver and AccessFile, so
            ' AccessFile must be set first.
            Dim cadena = $"Driver={Driver};Dbq={AccessFile.FullName};"
            Return New DatasourceGeneric With {.ConnectionString = cadena, .Dialect = SqlDialect.Generic}
        End Get
    End Property

    ''' <summary>
    ''' The table names are the FullName values of the tables that the source connection's
    ''' ExcelTables reports.
    ''' </summary>
    Function Tables() As IEnumerable(Of String)
        Dim tablas = SourceConnection.ExcelTables
        Return tablas.Select(Function(t) t.FullName).ToList
    End Function

    Public Overrides Function ToString() As String
        Return "BULK ACCES " & AccessFile.FullName
    End Function

    Protected Overrides Iterator Function CreateActions() As IEnumerable(Of EngineAction)
        For Each Table In Tables()
            ' The target is TargetSchema, a dot, and the table name passed through Encorcheta.
            ' With the default schema, it starts with "access.".
            Dim toTable As String = $"{TargetSchema}.{Table.Encorcheta}"
            Yield New BulkOdbcAction(Me, Table, toTable)
        Next
    End Function


End Class
