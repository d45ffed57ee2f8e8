' Bulk-loads every dBase table in a directory into one target schema. Invoke makes sure the schema
' exists and then runs one BulkOdbcAction per table name. Each sub-action gets this object as its
' IBulkAction. Through it, the sub-action reads the source connection, clean mode, skip-empty and
' create-if-missing flags, and parameters. Table names come from Tables when set; otherwise they
' come from the top-level .dbf files, minus the excluded names.
Imports Sydadex.Sql
Imports System.IO
<category("Importación y exportación")>
<SDL("BULK DBASE")>
Public Class BulkDbaseDatabaseAction
    Inherits EngineAction
    Implements IBulkAction, HiddenFeature

    Public Property Driver As String = "{Microsoft dBase Driver (*.dbf)}"
    Public Property Directory As DirectoryInfo
    Public Property TargetSchema As String = "dbase"
    Public Property CommandTimeout As Integer = 30 Implements IBulkAction.CommandTimeout
    Public Property ExcludeTables As New List(Of String)
    Public Property SkipEmptyTables As Boolean = False Implements IBulkAction.SkipEmptyTables
    Public Property CleanMode As CleanTableMode = CleanTableMode.None Implements IBulkAction.CleanMode
    Public Property CreateIfNotExists As Boolean = True Implements IBulkAction.CreateIfNotExists
    Public Property Tables As IEnumerable(Of String)
    Public Property Parameters As IEnumerable(Of IQueryStatement) Implements IBulkAction.Parameters
    Public Overrides Sub Invoke(engine As EngineContext)
        ' The schema is created before any sub-action runs, so target tables can be created inside
        ' it.
        engine.Connection.CreateSchemaIfNotExist(Me.TargetSchema, engine)
        For Each a In SubActions()
            engine.Execute(a)
        Next
    End Sub

    Public Function TablesToLoad() As IEnumerable(Of String)
        If Me.Tables IsNot Nothing Then Return Me.Tables
        ' Exclusion ignores case: excluding "Clientes" drops CLIENTES.dbf. An explicit Tables list
        ' skips this filter entirely.
        Return Me.Directory.GetFilesTopDirectory("*.dbf").Select(Function(file) New With {file, .name = file.NameWithoutExtension}).Where(Function(a) ExcludeTables.Select(Function(t) t.ToUpperInvariant).Contains(a.name.ToUpperInvariant) = False).Select(Function(a) a.name).ToList 
    End Function

    Protected Overrides Function CreateActions() As IEnumerable(Of EngineAction)
        ' Each target is qualified with the schema, so table CLIENTES loads into dbase.CLIENTES.
        Return Me.TablesToLoad.Select(Function(t) New BulkOdbcAction(Me, t, String.Format("{0}.{1}", Me.TargetSchema, t))).ToList
    End Function

    Public ReadOnly Property SourceConnection As IDataSource Implements IBulkAction.SourceConnection
        Get
            ' The directory is passed as Dbq, so the driver exposes each .dbf file in it as a
            ' table.
            Dim stringconnection = $"Driver={Me.Driver};Dbq={Me.Directory.FullName};"
            Return New DatasourceGeneric With {
               .ConnectionString = stringconnection,
               .Dialect = SqlDialect.Dbase
            }               
        End Get
    End Property 

    Public Overrides Function ToString() As String
        Return "BULK DBASE " & Me.Directory.FullName
    End Function

End Class
