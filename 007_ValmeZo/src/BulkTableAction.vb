' Copies a source table or query into a target table, either directly or, when Data is set, as a
' parent that creates one child action per data row. Invoke resolves the target connection first,
' using the explicit property and otherwise looking it up by name on the engine. With Data, the
' children come from GetChilds, their target schemas are created, and then the children run, in
' parallel when ParallelExecution is set, up to MaxDegreeOfParallelism at a time. Without Data,
' Invoke resolves the source connection and wraps the source and target identifiers in a
' BulkOdbcAction, which it executes as a sub-action. The row constructor lets each data row
' override any setting, falling back to the parent's value.
Imports Sydadex.Sql

<ObsoleteName("BULK SQL SERVER TABLE")>
<SDL("BULK TABLE")>
<Category("Importación y exportación")>
Public Class BulkTableAction
    Inherits EngineAction
    Implements IBulkAction, IHasDataProperty

    <NoSerialize>
    Public Property SourceConnection As IDataSource Implements IBulkAction.SourceConnection
    <NoSerialize>
    Public Property TargetConnection As IDataSource

    Public Property SourceConnectionName As String
    Public Property TargetConnectionName As String
    Public Property DatabaseName As String
    Public Property SchemaName As String
    Public Property TableName As String
    <ObsoleteName("SourceQuery")>
    Public Property Query As IQueryStatement

    ''' <summary>
    ''' Children inherit this "staging" default through the row constructor unless their row has a
    ''' TargetSchemaName column.
    ''' </summary>
    Public Property TargetSchemaName As String = "staging"
    Public Property TargetTableName As String

    <NoSerialize>
    Public Property Data As IQueryStatement Implements IHasDataProperty.Data
    Public Property ParallelExecution As Boolean = False Implements IHasDataProperty.ParallelExecution
    Public Property MaxDegreeOfParallelism As Integer = 10 Implements IHasDataProperty.MaxDegreeOfParallelism
    Public Property CleanMode As CleanTableMode = CleanTableMode.Drop Implements IBulkAction.CleanMode
    Public Property CommandTimeout As Integer = 30 Implements IBulkAction.CommandTimeout
    Public Property SkipEmptyTables As Boolean = False Implements IBulkAction.SkipEmptyTables
    Public Property CreateIfNotExists As Boolean = True Implements IBulkAction.CreateIfNotExists
    Public Property Collation As String

    Public Property Parameters As IEnumerable(Of IQueryStatement) Implements IBulkAction.Parameters

    ''' <summary>
    ''' Copies only the shared IBulkAction settings and the source connection, so table names, query
    ''' and target connection stay unset.
    ''' </summary>
    Friend Sub New(bulkAction As IBulkAction)
        CleanMode = bulkAction.CleanMode
        CommandTimeout = bulkAction.CommandTimeout
        CreateIfNotExists = bulkAction.CreateIfNotExists
        SkipEmptyTables = bulkAction.SkipEmptyTables
        Parameters = bulkAction.Parameters

        SourceConnection = bulkAction.SourceConnection
    End Sub

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Each property takes the value of the same-named column when the row has that column, and
    ''' otherwise the parent's value. For example, a row with only a TableName column gives a child
    ''' that keeps every parent setting except the table.
    ''' </summary>
    Public Sub New(bulkAction As BulkTableAction, row As DataRow)
        SourceConnection = row.GetValueIfExistsColumn("SourceConnection", bulkAction.SourceConnection)
        SourceConnectionName = row.GetValueIfExistsColumn("SourceConnectionName", bulkAction.SourceConnectionName)
        DatabaseName = row.GetValueIfExistsColumn("DatabaseName", bulkAction.DatabaseName)
        SchemaName = row.GetValueIfExistsColumn("SchemaName", bulkAction.SchemaName)
        TableName = row.GetValueIfExistsColumn("TableName", bulkAction.TableName)
        Query = row.GetValueIfExistsColumn("Query", bulkAction.Query)
        ' The obsolete SourceQuery column is read after Query, so when a row has both columns,
        ' SourceQuery wins.
        Query = row.GetValueIfExistsColumn("SourceQuery", Query)

        TargetConnection = row.GetValueIfExistsColumn("TargetConnection", bulkAction.TargetConnection)
        TargetConnectionName = row.GetValueIfExistsColumn("TargetConnectionName", bulkAction.TargetConnectionName)
        TargetSchemaName = row.GetValueIfExistsColumn("TargetSchemaName", bulkAction.TargetSchemaName)
        TargetTableName = row.GetValueIfExistsColumn("TargetTableName", bulkAction.TargetTableName)
        Collation = row.GetValueIfExistsColumn("Collation", bulkAction.Collation)

        CleanMode = row.GetValueIfExistsColumn("CleanMode", bulkAction.CleanMode)
        CommandTimeout = row.GetValueIfExistsColumn("CommandTimeout", bulkAction.CommandTimeout)
        SkipEmptyTables = row.GetValueIfExistsColumn("SkipEmptyTables", bulkAction.SkipEmptyTables)
        CreateIfNotExists = row.GetValueIfExistsColumn("CreateIfNotExists", bulkAction.CreateIfNotExists)

        Parameters = row.GetValueIfExistsColumn("Parameters", bulkAction.Parameters)

        ParallelExecution = row.GetValueIfExistsColumn("ParallelExecution", bulkAction.ParallelExecution)
        MaxDegreeOfParallelism = row.GetValueIfExistsColumn("MaxDegreeOfParallelism", bulkAction.MaxDegreeOfParallelism)
    End Sub

    Public Overrides Sub Invoke(engine As EngineContext)
        Dim target = Me.TargetConnection
        ' An explicitly assigned TargetConnection takes precedence over TargetConnectionName.
        target = If(target Is Nothing, engine.GetConnectionByNameOrDefault(TargetConnectionName), target)

        If Data IsNot Nothing Then
            ' Every child must be a BulkTableAction, or the Cast fails when the list is built.
            Dim l = Me.GetChilds(target, engine).Cast(Of BulkTableAction).ToList
            Dim schemaList = l.Select(Function(a) a.TargetSchemaName).ToList
            AddSubActions(l)

            ' Each distinct schema is created once, before any child runs, so parallel children
            ' don't race to create it. Null and empty schema names are skipped.
            For Each schema In schemaList.Distinct.SkipNulls.SkipEmpties()
                target.CreateSchemaIfNotExist(schema, engine)
            Next

            ' When the data yields no rows, only a message is written and nothing runs.
            If SubActions.IsEmpty() Then
                engine.WriteText(Language.Literals.ThereAreNoBulkJobsToRun)
            Else
                Me.ExecuteSubActions(SubActions, MaxDegreeOfParallelism, ParallelExecution, engine)
            End If

        Else
            ' A table name or a query is required. The message names only TableName even when both
            ' are missing.
            If TableName Is Nothing And Query Is Nothing Then
                Throw New NullReferenceException(String.Format(Language.Literals.TheValueOfParameterHasNotBeenSpecified, NameOf(TableName)))
            End If

            If SourceConnection Is Nothing Then
                SourceConnection = engine.GetConnectionByNameOrDefault(SourceConnectionName)
            End If

            ' A clone of the source with DatabaseName as its default database replaces the source,
            ' and a still-null source stays null.
            If DatabaseName IsNot Nothing Then
                SourceConnection = SourceConnection?.CloneWithDefaultDatabase(DatabaseName)
            End If

            ' This is Nothing when only a Query is given, so the ODBC action then reads from the
            ' query's RenreVo.
            Dim sourceTableId As String = TableName?.ToTableIdentifier(SchemaName).FullName
            Dim targetId = TargetTableId().FullName
            Dim odbcAction As BulkOdbcAction = New BulkOdbcAction(Me, sourceTableId, targetId)
            odbcAction.TargetConnection = target
            odbcAction.Collation = Collation
            odbcAction.RenreVo = Query?.RenreVo

            AddSubAction(odbcAction)

            Try
                engine.WriteText(String.Format(Language.Literals.StartsBulkFromParameterBetweenQuotesToParameterBetweenQuotes, odbcAction.SourceTableName, target.Name))
                odbcAction.Execute(engine)
            Catch ex As System.Exception
                Throw

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Only Data-driven parent actions save a log, and per-row children do not.
    ''' </summary>
    Public Overrides ReadOnly Property ShouldSaveLog As Boolean
        Get
            Return Data IsNot Nothing
        End Get
    End Property

    Friend Overrides Sub DbLogStart(engine As EngineContext)
        ' The log table is loaded, when this is the root action, before the base start logic runs.
        LoadLogTableIfRoot(engine)

        MyBase.DbLogStart(engine)
    End Sub

    ''' <summary>
    ''' TargetTableName falls back to TableName, qualified with TargetSchemaName. For example,
    ''' TableName "Orders" with no target name and the default schema targets Orders in schema
    ''' staging.
    ''' </summary>
    Public Function TargetTableId() As IIdentifier
        Return IfIsNull(TargetTableName, TableName).ToTableIdentifier(TargetSchemaName)
    End Function

    Public Overrides Function ToString() As String
        ' Parent actions have no single target, so they show a plain label.
        If Data IsNot Nothing Then
            Return NoTranslate("BULK SQL SERVER")
        Else
            Dim id = TargetTableId()
            Return NoTranslate($"BULK SQL SERVER ({id.FullName})")
        End If
    End Function
End Class
