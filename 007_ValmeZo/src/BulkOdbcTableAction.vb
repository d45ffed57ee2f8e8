' Copies rows from a source data source into a SQL Server table by streaming a data reader into
' SqlBulkCopy. Invoke cleans the target, optionally stops early when the source is empty, builds
' the source SQL through GetSql, and optionally creates the target from the reader's schema. It
' then bulk-copies the rows, records the copied row count and stamps the target table. Settings
' such as clean mode, timeouts and parameters come from the IBulkAction passed to the constructor.
Imports Sydadex.Sql

Public Class BulkOdbcTableAction
    Inherits EngineAction

    Public Property Dialect As SqlDialect = SqlDialect.TSql

    Public Property TargetConnection As IDataSource
    Public Property SourceConnection As IDataSource

    ''' <summary>
    ''' Set only by the constructor. The two-argument constructor leaves SourceTableName as Nothing,
    ''' so in that case GetSql needs SelectSql or RenreVo.
    ''' </summary>
    Friend ReadOnly TargetTableName As String
    Friend Property SourceTableName As String

    Public Sub New(db As IBulkAction, sourceTableName As String, targetTableName As String)
        ' Takes the source connection from the bulk action itself rather than from a separate
        ' argument.
        Me.New(db, db.SourceConnection, sourceTableName, targetTableName)
    End Sub

    Friend ReadOnly Property BulkAction As IBulkAction

    Public Sub New(db As IBulkAction, sourceConnection As IDataSource, sourceTableName As String, targetTableName As String)
        Me.New(db, targetTableName)
        Me.SourceConnection = sourceConnection
        Me.SourceTableName = sourceTableName
    End Sub

    Public Sub New(db As IBulkAction, targetTableName As String)
        _BulkAction = db
        Me.TargetTableName = targetTableName
    End Sub

    Friend Property RenreVo As String

    Friend Property SelectSql As String

    ''' <summary>
    ''' Precedence is SelectSql, then RenreVo, then SourceTableName. Only the last two are
    ''' deserialized and transpiled. The dialect is written into engine.ParseOptions, so the
    ''' caller's context keeps it afterwards.
    ''' </summary>
    Friend Function GetSql(params As StringDictionary(Of Object), engine As EngineContext) As String
        Dim rawSql = Me.RenreVo
        If Me.SelectSql IsNot Nothing Then
            Return Me.SelectSql
        End If

        If rawSql Is Nothing Then
            Dim tableName As String = Me.SourceTableName

            ' When the name is not a valid select, it is used as an identifier and turned into
            ' select-all SQL. A valid select with parameters goes through deserialization so the
            ' variables can be transpiled. Without parameters it is returned verbatim.
            If tableName.IsValidSelect = False Then
                rawSql = tableName.ToIdentifier.SelectAllSql
            ElseIf [params].IsNullOrEmpty = False Then
                rawSql = tableName
            Else
                Return tableName
            End If
        End If

        Dim q As ISydadexConsulta

        q = rawSql.SydadexDeserialize(Of ISydadexConsulta)

        ' A locally created engine is discarded, so the dialect only persists when the caller
        ' passes a non-null engine.
        If engine Is Nothing Then engine = New EngineContext
        If engine.ParseOptions Is Nothing Then engine.ParseOptions = New ParseOptions

        engine.ParseOptions.SqlDialect = Dialect

        Return q.TranspileWithVariables([params].ToSqlVariables(), Dialect)
    End Function

    Public Overrides Sub Invoke(engine As EngineContext)
        Dim targetCnn As IDataSource = TargetConnection.IfIsNull(engine.Connection)

        Dim toTableId As IIdentifier = TargetTableName.ToIdentifier

        ' Cleaning runs before the empty-source check, so a table skipped for having no rows has
        ' still been cleaned.
        CleanTableAcion.Execute(TargetTableName, Me.BulkAction.CleanMode, targetCnn, engine)

        If Me.BulkAction.SkipEmptyTables Then
            ' The row count uses the name after engine replacements, while the log message shows
            ' the raw SourceTableName.
            Dim sourceTable = SourceTableName.ApplyReplacements(engine)

            Dim rows = SourceConnection.GetRowsCount(sourceTable)

            If rows = 0 Then
                Logger.WriteLine(String.Format(Language.Literals.TheTableParameterBetweenQuotesNotHaveRecordsBulkIsOmited, SourceTableName))
                Return
            End If
        End If

        ' Parameter queries are evaluated against the target connection, not the source.
        Dim params_ As StringDictionary(Of Object) = targetCnn.QueriesToDictionary(Me.BulkAction.Parameters)

        Dim rawSql = Me.GetSql(params_, engine)

        ' The reader stays open through table creation and the copy, because both read from it.
        Using source As Data.Common.DbConnection = SourceConnection.CreateDbConnection()

            Using cmdFrom As Data.Common.DbCommand = source.CreateDbCommand(rawSql)
                cmdFrom.CommandTimeout = Me.BulkAction.CommandTimeout

                Using reader As Data.Common.DbDataReader = cmdFrom.ExecuteReader

                    Dim create As String

                    If Me.BulkAction.CreateIfNotExists Then
                        ' The CREATE statement is derived from the reader's column schema.
                        create = TargetTableName.ToIdentifier().CreateTableWithCollationSql(reader)
                        ExecuteNonQuery(targetCnn, create, engine)
                    End If

                    Logger.WriteLine(New ActionLogMessage(Me))

                    ' SqlBulkCopy opens its own connection from the connection string, separate
                    ' from targetCnn. A zero BulkCopyTimeout means no time limit. CommandTimeout
                    ' only bounds the source query.
                    Dim bulkInsert As New Microsoft.Data.SqlClient.SqlBulkCopy(targetCnn.ActualConnectionString, Microsoft.Data.SqlClient.SqlBulkCopyOptions.Default)

                    bulkInsert.BulkCopyTimeout = 0
                    bulkInsert.DestinationTableName = TargetTableName
                    bulkInsert.WriteToServer(reader)

                    Me.RowCount = CLng(GetType(Microsoft.Data.SqlClient.SqlBulkCopy).GetField("_rowsCopied",  'hit to change the name of this dark field when changing dotnet
                                                                System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.GetField).GetValue(bulkInsert))

                End Using
            End Using
        End Using

        ' Runs only after a completed copy. The early return for an empty source skips this stamp.
        targetCnn.SetExtendedPropertyOnTable(toTableId, "BulkDate", Date.Now)
    End Sub

    Public Overrides ReadOnly Property ShortDescription As String
        Get
            ' RowCount has a value only after Invoke finishes the copy. Before that the
            ' untranslated label is shown.
            If RowCount.HasValue Then
                Return String.Format(language.Literals.PerformedBulkInsertonParameterParenthesesParameterReadRecords, TargetTableName, RowCount)
            Else
                Return $"BULK INTO {TargetTableName}".NoTranslate
            End If
        End Get
    End Property
End Class
