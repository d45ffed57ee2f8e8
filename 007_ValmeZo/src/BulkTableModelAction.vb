' Bulk-loads the single table described by a TableModel as a child of a BulkAction, taking its
' command timeout, source connection, target table name and select SQL from the parent at
' construction. Invoke runs the sub-actions from CreateActions: a BulkOdbcAction when the model is
' local, otherwise a task that runs the model's query and bulk-loads the resulting DataTable,
' followed by a primary-key task when the model has keys.
Imports Sydadex.Sql

Friend Class BulkTableModelAction
    Inherits EngineAction
    Implements IBulkAction

    Public Property CleanMode As CleanTableMode = CleanTableMode.Drop Implements IBulkAction.CleanMode
    Public Property CommandTimeout As Integer Implements IBulkAction.CommandTimeout
    Public Property CreateIfNotExists As Boolean = True Implements IBulkAction.CreateIfNotExists
    Public Property SkipEmptyTables As Boolean = False Implements IBulkAction.SkipEmptyTables
    Public Property Parameters As IEnumerable(Of IQueryStatement) = Nothing Implements IBulkAction.Parameters

    Public ReadOnly Property SourceConnection As IDataSource Implements IBulkAction.SourceConnection

    Friend ReadOnly TargetTableName, SelectSql As String
    Private ReadOnly BulkAction As BulkAction, TableModel As TableModel

    Public Sub New(action As BulkAction, table As TableModel)
        Me.BulkAction = action
        Me.TableModel = table
        CommandTimeout = action.CommandTimeout
        _SourceConnection = action.GetDataSource(table)
        TargetTableName = action.GetIdentifier(table).FullName
        SelectSql = table.GetRenreVo
    End Sub

    Public Overrides Sub Invoke(engine As EngineContext)
        SubActions.Execute(engine)
    End Sub

    ''' <summary>
    ''' The model must be a QueryTableModel, or CType throws. The DataTable is renamed to the target
    ''' name so that the bulk load writes there, and the engine connection is used when the parent
    ''' has no target connection.
    ''' </summary>
    Public Sub BulkRemoteTable(engine As EngineContext)
        Dim dt = CType(Me.TableModel, QueryTableModel).Query.ExecuteQuery

        dt.RenameTable(TargetTableName.ToIdentifier)
        BulkAction.TargetConnection.IfIsNull(engine.Connection).BulkDataTable(dt)
    End Sub

    ''' <summary>
    ''' Runs after the load, because CreateActions yields it last.
    ''' </summary>
    Public Sub CreatePK(engine As EngineContext)
        Me.BulkAction.GetTargetConnection(engine).CreatePrimaryKey(TargetTableName.ToIdentifier, Me.TableModel.PrimaryKeys)
    End Sub

    Public Overrides Function ToString() As String
        Return MyBase.ToString()
    End Function

    Public Overrides ReadOnly Property ShortDescription As String
        Get
            Return NoTranslate($"Bulk ODBC table ({TargetTableName})")
        End Get
    End Property

    Protected Overrides Iterator Function CreateActions() As IEnumerable(Of EngineAction)
        ' Local models are copied through ODBC with the stored select SQL, while others are read
        ' into memory first.
        If Me.TableModel.IsLocal(BulkAction) Then
            Yield New BulkOdbcAction(Me, TargetTableName) With {.SourceConnection = Me.SourceConnection, .SelectSql = SelectSql, .TargetConnection = Me.BulkAction.TargetConnection}
        Else
            Yield New TaskAction(AddressOf BulkRemoteTable, Language.Literals.ReadRemoteTable)
        End If

        If Me.TableModel.PrimaryKeys.Any Then
            Yield New TaskAction(AddressOf CreatePK, Language.Literals.CreatePrimaryKey)
        End If
    End Function
End Class
