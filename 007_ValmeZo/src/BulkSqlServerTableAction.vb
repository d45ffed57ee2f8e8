' Defines a configurable action that bulk-copies SQL Server tables. It has two modes. When Data is
' set, it expands into one child action per data row, creates each distinct target schema, and
' runs the children with bounded parallelism. Otherwise it copies a single table by building
' qualified source and target names and delegating to BulkOdbcTableAction. It also implements
' IBulkAction, so it passes its clean mode, timeout and parameters to that action.
Imports Sydadex.Sql

<SDL("BULK SQL SERVER TABLE"), Category("Bulk")>
Public Class BulkSqlServerTableAction
    Inherits EngineAction
    Implements IBulkAction
    Implements IHasDataProperty


    ''' <summary>
    ''' These Shadows declarations hide any same-named base members. Code that reaches them through
    ''' the base type will not see these values.
    ''' </summary>
    Public Shadows Property TargetConnection As IDataSource

    Public Shadows Property DatabaseName As String
    Public Shadows Property SchemaName As String
    Public Shadows Property TableName As String

    Public Shadows Property TargetSchemaName As String = "sql"
    Public Shadows Property TargetTableName As String

    Public Property Data As IQueryStatement Implements IHasDataProperty.Data

    Public Property ParallelExecution As Boolean = False Implements IHasDataProperty.ParallelExecution

    Public Property MaxDegreeOfParallelism As Integer = 10 Implements IHasDataProperty.MaxDegreeOfParallelism


    ''' <summary>
    ''' Copies every IBulkAction setting, so child actions inherit the parent's clean mode, timeout,
    ''' parameters and source connection.
    ''' </summary>
    Friend Sub New(bulkAction As IBulkAction)
        Me.CleanMode = bulkAction.CleanMode
        Me.CommandTimeout = bulkAction.CommandTimeout
        Me.CreateIfNotExists = bulkAction.CreateIfNotExists
        Me.SkipEmptyTables = bulkAction.SkipEmptyTables
        Me.Parameters = bulkAction.Parameters
        Me.SourceConnection = bulkAction.SourceConnection
    End Sub

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Starts from the parent's settings, then overrides each name with the row's column when that
    ''' column exists. Columns absent from the row keep the parent value.
    ''' </summary>
    Public Sub New(bulkAction As BulkSqlServerTableAction, row As DataRow)
        Me.New(bulkAction.Cast(Of IBulkAction)())
        Me.TargetConnection = bulkAction.TargetConnection
        Me.TargetSchemaName = bulkAction.TargetSchemaName
        Me.SchemaName = bulkAction.SchemaName
        Me.TableName = bulkAction.TableName
        Me.TargetSchemaName = bulkAction.TargetSchemaName
        Me.TargetTableName = bulkAction.TargetTableName

        Me.SchemaName = GetValueIfExistsColumn(row, "SchemaName", Me.SchemaName)
        Me.TableName = GetValueIfExistsColumn(row, "TableName", Me.TableName)
        Me.TargetSchemaName = GetValueIfExistsColumn(row, "TargetSchemaName", Me.TargetSchemaName)
        Me.TargetTableName = GetValueIfExistsColumn(row, "TargetTableName", Me.TargetTableName)
        Me.DatabaseName = GetValueIfExistsColumn(row, "DatabaseName", Me.DatabaseName)
    End Sub

    Public Overrides Sub Invoke(engine As EngineContext)
        Dim targetCnn As IDataSource = TargetConnection.IfIsNull(engine.Connection)

        If Me.Data IsNot Nothing Then
            ' Children are built against the resolved target connection and must be
            ' BulkSqlServerTableAction instances for the cast to succeed.
            Dim bulks = Me.GetChilds(targetCnn).Cast(Of BulkSqlServerTableAction).ToList()

            Dim schemas = bulks.Select(Function(a) a.TargetSchemaName).ToList()

            Me.AddSubActions(bulks)

            ' Each distinct non-empty schema is created once, before any child runs. This keeps
            ' parallel children from racing to create the same schema.
            For Each schema In schemas.Distinct.SkipNulls().SkipEmpties()
                targetCnn.CreateSchemaIfNotExist(schema, engine)
            Next
            Me.ExecuteSubActions(Me.SubActions, Me.MaxDegreeOfParallelism, True, engine)
            Return
        End If

        ' TableName is required only in single-table mode. The Data branch returns before this
        ' check.
        If Me.TableName Is Nothing Then
            Throw New NullReferenceException(String.Format(Language.Literals.TheValueOfParameterHasNotBeenSpecified, NameOf(TableName)))
        End If
        If Me.DatabaseName IsNot Nothing Then
            ' Replaces this instance's SourceConnection with the clone, so a later Invoke clones
            ' from the already-cloned connection.
            Me.SourceConnection = Me.SourceConnection.CloneWithDefaultDatabase(Me.DatabaseName)
        End If
        Dim sourceTableName As String = Me.TableName.ToTableIdentifier(Me.SchemaName).FullName
        Dim destinnyTableName = Me.TargetTableId().FullName

        ' Passes itself as the IBulkAction, so the ODBC action reads the source connection and
        ' bulk settings from this instance.
        Dim bulkAction As New BulkOdbcTableAction(Me, sourceTableName, destinnyTableName) With {
            .TargetConnection = targetCnn
        }
        bulkAction.Execute(engine)
    End Sub

    Public Function TargetTableId() As IIdentifier
        ' With TableName "Orders", SchemaName "dbo" and no TargetTableName, the source is "Orders"
        ' in "dbo" and the target is "Orders" in the default "sql" schema.
        Return TargetTableName.IfIsNull(Me.TableName).ToTableIdentifier(Me.TargetSchemaName)
    End Function

    ''' <summary>
    ''' The defaults drop the target first, give the source query 30 seconds, and create the target
    ''' table when it is missing.
    ''' </summary>
    Public Property CleanMode As CleanTableMode = CleanTableMode.Drop Implements IBulkAction.CleanMode
    Public Property CommandTimeout As Integer = 30 Implements IBulkAction.CommandTimeout
    Public Property SkipEmptyTables As Boolean = False Implements IBulkAction.SkipEmptyTables
    Public Property CreateIfNotExists As Boolean = True Implements IBulkAction.CreateIfNotExists
    Public Property Parameters As IEnumerable(Of IQueryStatement) Implements IBulkAction.Parameters
    Public Shadows Property SourceConnection As IDataSource Implements IBulkAction.SourceConnection

    Public Overrides Function ToString() As String
        If Me.Data IsNot Nothing Then
            Return "BULK SQL SERVER".NoTranslate()
        End If

        Return $"BULK SQL SERVER ({TargetTableId().FullName})".NoTranslate
    End Function


End Class
