' Copies one source table or query into a target table by streaming a data reader into a bulk
' copy. Clean mode, skip-empty, create-if-missing and parameters come from the IBulkAction given
' to the constructor. Invoke cleans the target and may stop on an empty source. It then adds the
' parameter values to the engine's variables and runs the GetSql select on the source. Inside the
' reader callback, ExecuteReader creates the target table when asked and bulk copies the rows.
' Afterwards the target is stamped with a BulkDate extended property where the dialect allows it.
Imports Sydadex.Sql

   
Public Class BulkOdbcAction
    Inherits EngineAction
    Public Const DefaultCommantTimeout As Integer = 30
    ''' <summary>
    '''     Base de datos destino
    ''' </summary>
    ''' <returns></returns>
    Public Property TargetConnection As IDataSource
    Public Property SourceConnection As IDataSource   
    Public Property Collation As String
    Friend ReadOnly TargetTableName As String
    Friend Property SourceTableName As String

    ''' <summary>
    ''' The source connection is taken from the owning bulk action.
    ''' </summary>
    Public Sub New(db As IBulkAction, sourceTableName As String, targetTableName As String)
        Me.New(db, db.SourceConnection, sourceTableName, targetTableName)
    End Sub

    Friend ReadOnly Property BulkAction As IBulkAction  
    Public Sub New(db As IBulkAction, sourceConnection As IDataSource, sourceTableName As String, targetTableName As String)
        Me.New(db, targetTableName)
        Me.SourceConnection = sourceConnection
        Me.SourceTableName = sourceTableName
    End Sub

    ''' <summary>
    ''' This overload leaves SourceConnection and SourceTableName unset; Invoke reads
    ''' SourceConnection.Dialect, so they must be assigned before it runs.
    ''' </summary>
    Public Sub New(db As IBulkAction, targetTableName As String)
        _BulkAction = db 
        Me.TargetTableName = targetTableName
    End Sub

    Friend Property RenreVo As String
    Friend Property SelectSql As String

    ''' <summary>
    ''' Precedence is SelectSql, then RenreVo, then a table name that is already a valid
    ''' SELECT, then a select-all with the collation, else a plain select-all.
    ''' </summary>
    Friend Function GetSql() As String        
        Dim lRenreVo = RenreVo
        If SelectSql IsNot Nothing Then
            Return SelectSql
        Else If lRenreVo IsNot Nothing Then
            Return lRenreVo
        Else If SourceTableName.IsValidSelect Then
            Return SourceTableName                
        Else If Collation IsNot Nothing Then
            ' The collation-aware select is built using the source connection.
            Return SourceTableName.ToIdentifier.SelectAllSqlWithCollation(Collation, SourceConnection)
        Else 
            Return SourceTableName.ToIdentifier.SelectAllSql(Nothing)                
        End If            
    End Function

    Public Overrides Sub Invoke(engine As EngineContext)
        ' Falls back to the engine connection, then resolves that through ActualDatasource before
        ' any use.
        Dim target = If(TargetConnection, engine.Connection)
        target = target.ActualDatasource(engine)
        Dim LRenreVo As String = Me.RenreVo
        ' ParseOptions is created when absent, because the variable merge below reads and assigns
        ' its Variables.
        If ENGINE.ParseOptions Is Nothing Then ENGINE.ParseOptions = New ParseOptions
        Dim dialect = SourceConnection.Dialect
        Dim newIdentifier = TargetTableName.ToIdentifier
        ' Cleaning runs before the empty check, so a skipped empty source still leaves the target
        ' cleaned per CleanMode.
        CleanTableAcion.Execute(TargetTableName, Me.BulkAction.CleanMode, target, engine)

        If Me.BulkAction.SkipEmptyTables = True Then              
            Dim retorno = ExtensionesDeDataSource.TableOrQueryRowsCount(SourceConnection, Me.SourceTableName, engine) 
                ' When the count check returns False, nothing is read or written for this table.
                If retorno = False Then
                    Exit Sub
                End If
        End If
        
        
        ' Parameters are evaluated against the target and appended after the existing variables; a
        ' Nothing dictionary adds none.
        Dim vars As StringDictionary(Of Object) = target.QueriesToDictionary(Me.BulkAction.Parameters)                
        Dim currentVariables = engine.ParseOptions.Variables.EmptyIfNull.ToList
        currentVariables.AddRange(If(vars IsNot Nothing, vars.ToSqlVariables, Nothing).EmptyIfNull)
        engine.ParseOptions.Variables = currentVariables                
        ' The variables are in place before the statement is built and executed.
        Dim selectStatement = GetSql.ToStatement            
        ' Table creation and the bulk copy happen inside this callback, while the source reader is
        ' open.
        Dim queryAction As New QueryExecutionAction(SourceConnection, selectStatement) With { _
            .DataReaderHandler = Sub(reader, e) ExecuteReader(reader, e, target)
        }                            

        engine.WriteText(String.Format(Language.Literals.StartReadingDataFromParameter, SourceTableName))            
        queryAction.ExecuteQuery(engine)      

        ' The timestamp uses local time and is written only for dialects that support extended
        ' properties.
        If target.Dialect.HasExtendedProperties Then
            target.SetExtendedPropertyOnTable(newIdentifier, "BulkDate", Date.Now())              
        End If
    End Sub

    Private Sub ExecuteReader(reader As IDataReader, engine As EngineContext, target As IDataSource)     
        ' The table definition comes from the reader's schema table, so its columns follow the
        ' source result set.
        If Me.BulkAction.CreateIfNotExists Then
            CreateTargetTable(target, reader, engine)
        End If
        Me.Logger.WriteLine(New ActionLogMessage(Me))
        Dim newIdentifier = TargetTableName.ToIdentifier
        Try
            ' The copied row count is kept for ShortDescription.
            Me.RowCount = target.ExecuteBulkCopy(reader, newIdentifier, 0, engine)
        Catch ex As Exception
            ' The error is logged with the target name and then rethrown, so the engine still sees
            ' the failure.
            Me.Logger.WriteError(String.Format(Language.Literals.ErrorReadingWritingColonParameter, TargetTableName), ex)
            Throw
        End Try
    End Sub

    Public Sub CreateTargetTable(target As IDataSource, reader As IDataReader, engine As EngineContext)
        Dim newIdentifier = Me.TargetTableName.ToIdentifier
        Dim dialect1 = Me.SourceConnection.Dialect
        Dim targetdialect = target.Dialect
        Dim Schema As DataTable = reader.GetSchemaTable
        ' The schema table is tagged with the source dialect before the target creates its table
        ' from it.
        Schema.SetSqlDialect(dialect1)
        target.CreateTableIfNotExists(Schema, newIdentifier, engine)
    End Sub

    Public Overrides ReadOnly Property ShortDescription As String
        Get
            ' After a copy of 500 rows, the description uses the read-records message; before any
            ' copy it is "BULK INTO name".
            If Me.RowCount.HasValue Then
                Return String.Format(Language.Literals.PerformedBulkInsertonParameterParenthesesParameterReadRecords, TargetTableName, Me.RowCount)
            Else
                Return $"BULK INTO {TargetTableName}".NoTranslate
            End If
        End Get
    End Property
End Class
