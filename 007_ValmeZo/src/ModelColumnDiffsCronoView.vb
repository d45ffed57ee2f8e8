Imports Sydadex.Sql
Imports System.Data

''' <summary>
''' Schema-drift report of model columns against the database. One row per
''' (model, column), pairing the column as the model declares it with the
''' column as the target table exposes it, plus one row per database column
''' the model does not declare. The per-column differences are obtained
''' from ColumnInfo.Differences of the real column against the real table.
''' </summary>
<Name("Crono$model_column_diffs")>
Public Class ModelColumnDiffsCronoView
Inherits ProjectCodeCronoView
   Implements StableCronoView

   ' Status codes of the view. One row can accumulate several codes: its
   ' status is the first error found's, otherwise the first warning's
   Public Const OkStatus As String = "ok"
   Public Const WarningStatus As String = "warning"
   Public Const ErrorStatus As String = "error"

   Public Const MissingInDbCode As String = "missing_in_db"
   Public Const ExtraInDbCode As String = "extra_in_db"
   Public Const UnknownTypeCode As String = "unknown_type"
   Public Const MissingTableCode As String = "missing_table"

   Public Shared Shadows ReadOnly Identifier As IIdentifier = "crono.model_column_diffs".ToIdentifier
   Public Const ViewName = "crono.model_column_diffs"

   Public Const ModelColumnName = "model"
   Public Const TableColumnName = "table"
   Public Const ColumnNameColumnName = "column_name"
   Public Const IsAuditColumnName = "is_audit"
   Public Const ModelTypeColumnName = "model_type"
   Public Const ModelIsPrimaryKeyColumnName = "model_is_primary_key"
   Public Const ModelIsNotNullColumnName = "model_is_not_null"
   Public Const ModelIndexColumnName = "model_index"
   Public Const DbTypeColumnName = "db_type"
   Public Const DbIsIdentityColumnName = "db_is_identity"
   Public Const DbIsPrimaryKeyColumnName = "db_is_primary_key"
   Public Const DbIsNotNullColumnName = "db_is_not_null"
   Public Const DbIndexColumnName = "db_index"
   Public Const StatusColumnName = "status"
   Public Const DifferencesColumnName = "differences"

   <Index(0)>
   Public Property Filter As String

   Public Overrides ReadOnly Property EmptyTable As DataTable
      Get
         ' ToTable fills rows by position, so any change to this column order must be mirrored
         ' there.
         Dim result = New DataTable
         result.AddColumn(Of String)(ModelColumnName)
         result.AddColumn(Of String)(TableColumnName)
         result.AddColumn(Of String)(ColumnNameColumnName)
         result.AddColumn(Of Boolean)(IsAuditColumnName)
         result.AddColumn(Of String)(ModelTypeColumnName)
         result.AddColumn(Of Boolean?)(ModelIsPrimaryKeyColumnName)
         result.AddColumn(Of Boolean?)(ModelIsNotNullColumnName)
         result.AddColumn(Of String)(ModelIndexColumnName)
         result.AddColumn(Of String)(DbTypeColumnName)
         result.AddColumn(Of Boolean?)(DbIsIdentityColumnName)
         result.AddColumn(Of Boolean?)(DbIsPrimaryKeyColumnName)
         result.AddColumn(Of Boolean?)(DbIsNotNullColumnName)
         result.AddColumn(Of String)(DbIndexColumnName)
         result.AddColumn(Of String)(StatusColumnName)
         result.AddColumn(Of String)(DifferencesColumnName)

         Return result
      End Get
   End Property

   Public Overrides Function Table(project As ProjectParseResult) As DataTable
      ' Without a transpilation context there is no connection, so this overload always returns
      ' only the columns.
      Return EmptyTable
   End Function

   ''' <summary>
   ''' Diffs the model columns of the filtered models against the columns
   ''' of their target tables; requires the transpilation context so the
   ''' connection can be reused.
   ''' </summary>
   Public Overrides Function Table(project As ProjectParseResult, context As TranspileContext) As DataTable
      Dim engine = TryCast(context?.EngineContext, EngineContext)
      Dim connection = If(context?.Connection, engine?.Connection)

      ' Without an engine or a connection, or with an ODBC schema, the view is empty instead of
      ' failing.
      If engine Is Nothing OrElse connection Is Nothing OrElse connection.UseOdbcSchema Then
         Return EmptyTable
      End If

      ' ReadTable reads context.Connection, so it must be set. The engine's connection is placed
      ' on a clone instead of on the context passed in.
      If context.Connection Is Nothing Then
         context = context.Clone
         context.Connection = connection
      End If

      Dim result As New List(Of ModelColumnDiff)
      ' Statements sharing a model name, ignoring case, form one group and yield a single goal.
      For Each g In ModelStatementsCronoView.Filtered(project.ModelStatements, Filter).GroupBy(Function(m) m.Name, StringComparer.OrdinalIgnoreCase)
         Dim goal = GoalOf(g)
         If goal IsNot Nothing Then
            ' A failure in one model becomes a warning and gives that model no rows. The remaining
            ' models are still diffed.
            Try
               result.AddRange(Diff(goal, context, engine))
            Catch e As Exception
               engine?.WriteWarning(String.Format(Language.Literals.TheTypesOfTheModelCouldNotBeDeducedFromParameterBetweenQuotesColonParameter, goal.Path, e.MessageWithCode))
            End Try
         End If
      Next

      Return ToTable(result)
   End Function

   ''' <summary>
   ''' The instruction that declares the columns of a model's statements.
   ''' </summary>
   Public Shared Function GoalOf(statements As IEnumerable(Of ProjectModel)) As ProjectModel
      Dim result = statements.ToList
      ' A statement whose load has a query wins, otherwise the first Model instruction is used.
      ' Nothing skips the group.
      Return If(result.FirstOrDefault(Function(m) ModelColumnsSydadexView.ModelLoadOf(m.Statement)?.QueryStatement IsNot Nothing),
                result.FirstOrDefault(Function(m) m.Statement.Type = InstructionType.Model))
   End Function

   ''' <summary>
   ''' Identifier of the target table (the load's target table, otherwise
   ''' the model's table).
   ''' </summary>
   Public Shared Function TableIdOf(goal As ProjectModel) As IIdentifier
      ' The load's target table takes precedence over the model name.
      Return If(ModelColumnsSydadexView.ModelLoadOf(goal.Statement)?.TargetTable, goal.Statement.Model)
   End Function

   ''' <summary>
   ''' The model columns: those of the load when there is one, otherwise
   ''' the declared model columns as they end up in the table.
   ''' </summary>
   Public Shared Function GoalColumns(goal As ProjectModel, context As TranspileContext) As List(Of IColumn)
      Dim load = ModelColumnsSydadexView.ModelLoadOf(goal.Statement)
      Return If(load Is Nothing,
                goal.Statement.ModelColumns.Select(AddressOf TableColumn).ToList,
                ModelColumnsSydadexView.LoadColumns(load, context, goal.Name))
   End Function

   ''' <summary>
   ''' The audit columns created by the engine for the load's ETL type,
   ''' which have no counterpart in the model.
   ''' </summary>
   Public Shared Function AuditNames(goal As ProjectModel, engine As EngineContext) As HashSet(Of String)
      Dim load = ModelColumnsSydadexView.ModelLoadOf(goal.Statement)
      ' Without a load the set is empty, so no column is flagged as audit.
      Return If(load Is Nothing,
                New HashSet(Of String)(StringComparer.OrdinalIgnoreCase),
                engine.EtlOptions.AuditColumns(load.EtlType).ToHashSet(StringComparer.OrdinalIgnoreCase))
   End Function

   ''' <summary>
   ''' The diff rows of one model's goal: every goal column compared with
   ''' the target table, or reported as an error when the table is missing.
   ''' </summary>
   Public Shared Function Diff(goal As ProjectModel, context As TranspileContext, engine As EngineContext) As List(Of ModelColumnDiff)
      Dim tableId = TableIdOf(goal)
      Dim columns = GoalColumns(goal, context)
      Dim audits = AuditNames(goal, engine)
      Dim table = ReadTable(context.Connection, tableId, engine)

      ' When the table is missing, no extra-column rows are produced, only one missing_table error
      ' per goal column.
      Return If(table Is Nothing,
                MissingTableRows(goal.Name, tableId.FullName, columns, audits),
                CompareColumns(goal.Name, tableId.FullName, columns, audits, table, engine))
   End Function

   ''' <summary>
   ''' Metadata of the table with its columns, indexes, foreign keys and
   ''' constraints; Nothing when the table does not exist.
   ''' </summary>
   Public Shared Function ReadTable(connection As IDataSource, tableId As IIdentifier, engine As EngineContext) As TableInfo
      Dim result As TableInfo = Nothing
      Dim log = engine.Logger

      Try
         Dim task = Sub()
                       result = connection.GetTableInfo(tableId, log)
                       ' Nothing means the table does not exist; the further metadata reads are
                       ' then skipped.
                       If result IsNot Nothing Then
                          result.GetColumns(log)
                          result.GetIndexes(log)
                          result.GetForeignKeys(log)
                          result.GetConstraints(log)
                       End If
                    End Sub
         If engine Is Nothing Then
            task()
         Else
            Using msg = engine.StartText(String.Format(Language.Literals.ObtainingMetadataOfTheTableParameterInDatabase, tableId.FullName))
               task()
               ' Finish is reached only on success. On an exception the message is disposed
               ' without it.
               msg.Finish(Nothing)
            End Using
         End If
      Catch e As Exception
         ' Every failure while reading metadata is rethrown as a CronoException naming the table,
         ' which Table turns into a warning.
         Throw New CronoException(String.Format(Language.Literals.TheMetadataOfTheTableParameterCouldNotBeObtainedInDatabaseColonParameter, tableId.FullName, e.MessageWithCode), e, False)
      End Try

      Return result
   End Function

   ''' <summary>
   ''' One row per model column merging every difference found: columns
   ''' missing in database are errors, columns of unknown type and
   ''' differences are warnings, PRIMARY KEY and computed columns are not
   ''' compared. Extra db columns follow as warnings, by position.
   ''' </summary>
   Public Shared Function CompareColumns(model As String, tableName As String, goalColumns As List(Of IColumn), auditNames As HashSet(Of String),
                                         table As TableInfo, engine As EngineContext) As List(Of ModelColumnDiff)
      Dim log = engine.Logger
      Dim result As New List(Of ModelColumnDiff)

      For Each goal In goalColumns
         Dim real = table.FindColumn(goal.Name, log)
         Dim row = New ModelColumnDiff(model, tableName, goal.Name, auditNames.Contains(goal.Name), ColumnDiffSide.[Of](goal), If(real Is Nothing, Nothing, ColumnDiffSide.[Of](real, table, log)))

         If real Is Nothing Then
            row.Add(ErrorStatus, MissingInDbCode)
         ElseIf Not goal.IsPK AndAlso goal.ComputedExpression Is Nothing Then
            ' An untyped model column is not passed to Differences, so its only code is
            ' unknown_type.
            If Not goal.HasDataType Then
               row.Add(WarningStatus, UnknownTypeCode)
            Else
               ' Each difference adds its own warning code, so one row can carry several codes in
               ' the order Differences returns them.
               For Each t In real.Differences(table, goal, engine)
                  row.Kinds.Add(t)
                  row.Add(WarningStatus, DifferenceCode(t))
               Next
            End If
         End If

         result.Add(row)
      Next

      ' Extra db columns
      Dim goalNames = goalColumns.Select(Function(c) c.Name).ToHashSet(StringComparer.OrdinalIgnoreCase)
      ' Names are matched case-insensitively against the goal columns. Whatever is left is
      ' reported in table position order, after all goal columns.
      For Each c In table.GetColumns(log).Where(Function(col) Not goalNames.Contains(col.Name)).OrderBy(Function(col) col.Position)
         Dim row = New ModelColumnDiff(model, tableName, c.Name, False, Nothing, ColumnDiffSide.[Of](c, table, log))
         row.Add(WarningStatus, ExtraInDbCode)
         result.Add(row)
      Next

      Return result
   End Function

   ''' <summary>
   ''' When the target table does not exist every model column is an error.
   ''' </summary>
   Public Shared Function MissingTableRows(model As String, tableName As String, goalColumns As List(Of IColumn), auditNames As HashSet(Of String)) As List(Of ModelColumnDiff)
      Dim result As New List(Of ModelColumnDiff)

      For Each goal In goalColumns
         Dim row = New ModelColumnDiff(model, tableName, goal.Name, auditNames.Contains(goal.Name), ColumnDiffSide.[Of](goal), Nothing)
         row.Add(ErrorStatus, MissingTableCode)
         result.Add(row)
      Next

      Return result
   End Function

   ''' <summary>
   ''' The column as it ends up in the table: PRIMARY KEY columns as they
   ''' are, the others as a SchemaColumn that keeps the raw column.
   ''' </summary>
   Public Shared Function TableColumn(c As IColumn) As IColumn
      If c.IsPK Then Return c
      Return New SchemaColumn(c.Name, ModelColumn.DataTypeOf(c), c.IsNotNull, c.IsBk) With {.RawColumn = c}
   End Function

   Public Shared Function DifferenceCode(difference As ColumnDifference) As String
      Select Case difference
         Case ColumnDifference.DataType : Return "data_type"
         Case ColumnDifference.Nullability : Return "nullability"
         Case ColumnDifference.UniqueIndex : Return "unique_index"
         Case ColumnDifference.DefaultValue : Return "default_value"
         ' Any difference not listed above is reported as foreign_key.
         Case Else : Return "foreign_key"
      End Select
   End Function

   Public Shared Function ToTable(rows As IEnumerable(Of ModelColumnDiff)) As DataTable
      Dim result = New ModelColumnDiffsCronoView().EmptyTable

      For Each row In rows
         Dim goal = row.ModelSide
         Dim real = row.DbSide
         ' The values are positional and must follow the column order of EmptyTable. A missing
         ' side (the db side of a column missing in the database, the model side of an extra
         ' column) yields DBNull in all five of its fields.
         result.Rows.Add({row.Model, row.Table, row.Name, row.IsAudit,
                          If(CObj(goal?.Type), DBNull.Value), NullableBool(goal?.IsPK), NullableBool(goal?.IsNotNull), If(CObj(goal?.Index), DBNull.Value),
                          If(CObj(real?.Type), DBNull.Value), NullableBool(real?.IsIdentity), NullableBool(real?.IsPK), NullableBool(real?.IsNotNull), If(CObj(real?.Index), DBNull.Value),
                          row.Status,
                          If(row.Codes.Count <> 0, String.Join(", ", row.Codes), CObj(DBNull.Value))})
      Next

      Return result
   End Function

   Private Shared Function NullableBool(value As Boolean?) As Object
      Return If(value Is Nothing, CObj(DBNull.Value), value.Value)
   End Function
End Class

''' <summary>
''' One side of a column pairing: how the column appears in the model
''' declaration or in the database.
''' </summary>
Public NotInheritable Class ColumnDiffSide
   Public Property Type As String
   Public Property IsIdentity As Boolean
   Public Property IsPK As Boolean
   Public Property IsNotNull As Boolean
   Public Property Index As String

   Public Shared Function [Of](c As IColumn) As ColumnDiffSide
      Return New ColumnDiffSide With {.Type = ModelColumn.DataTypeOf(c),
                                      .IsPK = c.IsPK,
                                      .IsNotNull = c.IsNotNull,
                                      .Index = If(c.IsPK, Nothing, c.UniqueIndexType)}
   End Function

   Public Shared Function [Of](real As ColumnInfo, table As TableInfo, logger As Logger) As ColumnDiffSide
      ' Only the index with the column's default index name is looked up; if it is not found,
      ' Index is Nothing.
      Dim uniqueIndex = If(real.IsPrimaryKey, Nothing, table.FindIndex(table.Identifier.DefaultIndexName(real.Name), logger)?.UniqueIndexType)
      Return New ColumnDiffSide With {.Type = real.FullSqlType,
                                      .IsIdentity = real.IsIdentity,
                                      .IsPK = real.IsPrimaryKey,
                                      .IsNotNull = Not real.IsNullable,
                                      .Index = uniqueIndex}
   End Function
End Class

''' <summary>
''' One output row of Crono$model_column_diffs: a model column against
''' the column as it currently is in the database. Status cumulates
''' through Add: it takes the first error found's when any, otherwise the
''' first warning's. Codes lists every code added.
''' </summary>
Public NotInheritable Class ModelColumnDiff
   Public ReadOnly Property Model As String
   Public ReadOnly Property Table As String
   Public ReadOnly Property Name As String
   Public ReadOnly Property IsAudit As Boolean
   Public ReadOnly Property ModelSide As ColumnDiffSide
   Public ReadOnly Property DbSide As ColumnDiffSide
   ''' <summary>
   ''' A row that never receives a code keeps this status.
   ''' </summary>
   Public Property Status As String = ModelColumnDiffsCronoView.OkStatus
   ''' <summary>
   ''' Only differences from ColumnInfo.Differences are kept here. Missing, extra and unknown-type
   ''' rows have codes but no kinds.
   ''' </summary>
   Public ReadOnly Property Kinds As New List(Of ColumnDifference)
   Public ReadOnly Property Codes As New List(Of String)

   Public Sub New(model As String, table As String, name As String, isAudit As Boolean, modelSide As ColumnDiffSide, dbSide As ColumnDiffSide)
      Me.Model = model
      Me.Table = table
      Me.Name = name
      Me.IsAudit = isAudit
      Me.ModelSide = modelSide
      Me.DbSide = dbSide
   End Sub

   Public Sub Add(status As String, code As String)
      ' An error always overwrites the status, while a warning only replaces ok, so a later
      ' warning never downgrades an error. Every code is appended, even when the status does not
      ' change.
      If status = ModelColumnDiffsCronoView.ErrorStatus OrElse Me.Status = ModelColumnDiffsCronoView.OkStatus Then Me.Status = status
      Codes.Add(code)
   End Sub
End Class
