' Bulk-loads dBase files from one directory into a schema on the engine's connection through ODBC.
' Invoke creates the schema and then runs one BulkOdbcTableAction per name from TablesToLoad.
' TablesToLoad uses the explicit Tables list when it is set and otherwise the .dbf file names in
' the directory, minus ExcludeTables. SourceConnection builds the ODBC string with Dbq set to the
' directory itself.
Imports System.IO
Imports ValmeZo
Imports Sydadex.Sql

<SDL("BULK DBASE"), Category("Bulk")>
Public Class BulkDbaseDatabaseAction
    Inherits EngineAction
    Implements IBulkAction

    Property Driver As String = "{Microsoft dBase Driver (*.dbf)}" Implements IBulkAction.Driver

    Property Directory As IO.DirectoryInfo

    Property TargetSchema As String = "dbase" Implements IBulkAction.TargetSchema
    Property CommandTimeout As Integer = 30 Implements IBulkAction.CommandTimeout

    Property ExcludeTables As New List(Of String) Implements IBulkAction.ExcludeTables

    Property SkipEmptyTables As Boolean = False Implements IBulkAction.SkipEmptyTables

    Property CleanMode As CleanTableMode = CleanTableMode.NotSet Implements IBulkAction.CleanMode

    Property CreateIfNotExists As Boolean = True Implements IBulkAction.CreateIfNotExists

    Property Tables As IEnumerable(Of String)

    Public Property Parameters As IEnumerable(Of ICronoConsulta) Implements IBulkAction.Parameters

    Public Overrides Sub Invoke(engine As EngineContext)
        engine.Connection.CreateSchemaIfNotExist(TargetSchema, engine)
        For Each A In SubActions()
            engine.Execute(A)
        Next
    End Sub

    Public Function TablesToLoad() As IEnumerable(Of String)
        ' An explicit Tables list is returned as is, so ExcludeTables is not applied to it.
        If Tables IsNot Nothing Then
            Return Tables
        Else
            ' Names are file names without extension, compared case-insensitively, so excluding
            ' Clients drops CLIENTS.dbf.
            Return Me.Directory.GetFilesTopDirectory("*.dbf").Select(Function([file]) (file:=[file], name:=[file].NameWithoutExtension)).
                        Where(Function(a) Not ExcludeTables.Select(Function(t) t.ToUpperInvariant).Contains(a.name.ToUpperInvariant)).Select(Function(a) a.name).ToList
        End If
    End Function

    Protected Overrides Function CreateActions() As IEnumerable(Of EngineAction)
        ' Unlike the Access action, target names are not bracketed here, and the action list is
        ' built at once rather than lazily.
        Return (From Table In TablesToLoad() Select New BulkOdbcTableAction(Me, Table, $"{TargetSchema}.{Table}")).ToList()
    End Function

    Public ReadOnly Property SourceConnection As IDataSource Implements IBulkAction.SourceConnection
        Get
            ' For example, the default driver gives Driver={Microsoft dBase Driver (*.dbf)};Dbq=
            ' followed by the directory's full path and a semicolon.
            Dim connStr = $"Driver={Driver};Dbq={Directory.FullName};"
            Return New DatasourceGeneric With {.ConnectionString = connStr}
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return "BULK DBASE " & Directory.FullName
    End Function


End Class
