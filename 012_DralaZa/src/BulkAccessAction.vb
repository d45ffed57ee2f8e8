' Bulk-loads the tables of an Access file into a schema on the engine's connection. Invoke makes
' sure the target schema exists and then runs the sub-actions that CreateActions yields, one
' BulkOdbcTableAction per table. Both the table list and each table action read through
' SourceConnection, an ODBC data source built from Driver and AccessFile.
Imports System.IO
Imports ValmeZo
Imports Sydadex.Sql

<SDL("BULK ACCESS"), Category("Bulk")>
Public Class BulkAccessAction
    Inherits EngineAction
    Implements IBulkAction

    Property CleanMode As CleanTableMode = CleanTableMode.NotSet Implements IBulkAction.CleanMode

    Property CreateIfNotExists As Boolean = True Implements IBulkAction.CreateIfNotExists

    Property Driver As String = "{Microsoft Access Driver (*.mdb, *.accdb)}" Implements IBulkAction.Driver

    Property AccessFile As IO.FileInfo

    Property TargetSchema As String = "access" Implements IBulkAction.TargetSchema
    Property CommandTimeout As Integer = 30 Implements IBulkAction.CommandTimeout

    Property ExcludeTables As New List(Of String) Implements IBulkAction.ExcludeTables
    Public Property SkipEmptyTables As Boolean Implements IBulkAction.SkipEmptyTables

    Public Overrides Sub Invoke(engine As EngineContext)
        ' The schema is created first because every sub-action writes into TargetSchema.
        engine.Connection.CreateSchemaIfNotExist(TargetSchema, engine)
        For Each A In SubActions()
            engine.Execute(A)
        Next
    End Sub

    Public Property Parameters As IEnumerable(Of ICronoConsulta) Implements IBulkAction.Parameters

    Public ReadOnly Property SourceConnection As IDataSource Implements IBulkAction.SourceConnection
        Get
            ' The string is rebuilt on each read, for example Driver={Microsoft Access Driver
            ' (*.mdb, *.accdb)};Dbq= followed by the file's full path and a semicolon with the
            ' defaults.
            Dim connStr = $"Driver={Driver};Dbq={AccessFile.FullName};"
            Return New DatasourceGeneric With {.ConnectionString = connStr}
        End Get
    End Property

    Public Function Tables() As IEnumerable(Of String)
        ' Full names from the source connection's table listing are copied into a list.
        Return Me.SourceConnection.ExcelTables.Select(Function(t) t.FullName).ToList
    End Function

    Public Overrides Function ToString() As String
        Return "BULK ACCES " & AccessFile.FullName
    End Function

    Protected Overrides Iterator Function CreateActions() As IEnumerable(Of EngineAction)
        For Each Table In Tables()
            ' Only the target name is bracketed by Encorcheta. The source table name is passed as
            ' listed.
            Yield New BulkOdbcTableAction(Me, Table, $"{TargetSchema}.{Table.Encorcheta}")
        Next
    End Function

End Class
