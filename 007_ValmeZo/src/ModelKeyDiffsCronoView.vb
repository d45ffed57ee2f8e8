Imports Sydadex.Sql

''' <summary>
''' Compares the primary / business / foreign keys declared by a model script with the
''' keys actually present in the database table, one row per key per model.
'''
''' The join between the script-side keys (ProjectParseResult) and the database-side
''' keys (TableInfo) is established here.
'''
''' Reported inconsistencies:
'''
''' * the column set a key covers, or the model and columns it references, do not match;
''' * keys present in the database but not declared in the model;
''' * an entirely missing table, whose keys are reported as missing too.
'''
''' The compare runs only when an engine and a connection are available.
''' </summary>
<Sydadex.Sql.Name("Crono$model_key_diffs")>
Public Class ModelKeyDiffsCronoView
	Inherits ProjectCodeCronoView
	Implements StableCronoView

	Public Const ColumnsCode As String = "columns"
	Public Const ReferencedModelCode As String = "referenced_model"
	Public Const ReferencedColumnsCode As String = "referenced_columns"

	Public Const ViewName As String = "crono.model_key_diffs"

	Public Const ModelColumnName As String = "model"
	Public Const TableColumnName As String = "table"
	Public Const KeyTypeColumnName As String = "key_type"
	Public Const NameColumnName As String = "name"
	Public Const ModelColumnsColumnName As String = "model_columns"
	Public Const ModelReferencedModelColumnName As String = "model_referenced_model"
	Public Const ModelReferencedColumnsColumnName As String = "model_referenced_columns"
	Public Const DbColumnsColumnName As String = "db_columns"
	Public Const DbReferencedModelColumnName As String = "db_referenced_model"
	Public Const DbReferencedColumnsColumnName As String = "db_referenced_columns"
	Public Const StatusColumnName As String = "status"
	Public Const DifferencesColumnName As String = "differences"

	Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier()

	<Sydadex.Sql.Index(0)> Public Property Filter As String

	Public Overrides ReadOnly Property EmptyTable As DataTable
		Get
			Dim t As New DataTable()
			t.AddColumn(Of String)(ModelColumnName)
			t.AddColumn(Of String)(TableColumnName)
			t.AddColumn(Of String)(KeyTypeColumnName)
			t.AddColumn(Of String)(NameColumnName)
			t.AddColumn(Of String)(ModelColumnsColumnName)
			t.AddColumn(Of String)(ModelReferencedModelColumnName)
			t.AddColumn(Of String)(ModelReferencedColumnsColumnName)
			t.AddColumn(Of String)(DbColumnsColumnName)
			t.AddColumn(Of String)(DbReferencedModelColumnName)
			t.AddColumn(Of String)(DbReferencedColumnsColumnName)
			t.AddColumn(Of String)(StatusColumnName)
			t.AddColumn(Of String)(DifferencesColumnName)
			Return t
		End Get
	End Property

	Public Overrides Function Table(project As ProjectParseResult) As DataTable
		' Without a context there is no connection to read from, so this overload is always
		' empty.
		Return EmptyTable
	End Function

	' Overload that sees the connection, so the compare reads real table structures from
	' the database. Without an engine or a usable connection, returns the empty table.
	Public Overrides Function Table(project As ProjectParseResult, context As TranspileContext) As DataTable
		Dim engine As EngineContext = TryCast(context?.EngineContext, EngineContext)
		Dim connection As IDataSource = If(context?.Connection, engine?.Connection)

		' Any of these conditions yields an empty result instead of a partial compare.
		If engine Is Nothing OrElse connection Is Nothing OrElse connection.UseOdbcSchema() Then
			Return EmptyTable
		End If

		Dim rows As New List(Of ModelKeyDiff)

		' Statements are grouped by model name ignoring case; a group without a goal model
		' produces no rows at all.
		For Each g In ModelStatementsCronoView.Filtered(project.ModelStatements, Filter).GroupBy(Function(m) m.Name, StringComparer.OrdinalIgnoreCase)
			Dim goal As ProjectModel = ModelColumnDiffsCronoView.GoalOf(g)

			If goal IsNot Nothing Then
				rows.AddRange(Diff(goal, ModelKeysSydadexView.Keys(g, engine.EtlOptions), connection, engine))
			End If
		Next

		Return ToTable(rows)
	End Function

	' Compares the goal keys with the table's actual keys, and fills the rows. A missing
	' table gives each model key a row with status error.
	Public Shared Function Diff(goal As ProjectModel, modelKeys As List(Of ModelKey), connection As IDataSource, engine As EngineContext) As List(Of ModelKeyDiff)
		Dim tableId As IIdentifier = ModelColumnDiffsCronoView.TableIdOf(goal)
		Dim table As TableInfo = ModelColumnDiffsCronoView.ReadTable(connection, tableId, engine)

		If table Is Nothing Then
			Return MissingTableRows(goal.Name, tableId.FullName, modelKeys)
		End If

		Return CompareKeys(goal.Name, tableId.FullName, modelKeys, table, engine.Logger())
	End Function

	' Compares a model's keys with a table's structure (both sides given). The model side
	' keeps the declared order; the table side comes sorted by column position.
	Public Shared Function CompareKeys(model As String, tableName As String, modelKeys As List(Of ModelKey), table As TableInfo, logger As Logger) As List(Of ModelKeyDiff)
		Dim rows As New List(Of ModelKeyDiff)
		' Position order only shapes the db_columns text; SameColumns ignores order.
		Dim dbColumns As List(Of String) = (From c In table.GetColumns(logger) Where c.IsPk Order By c.Position Select c.Name).ToList()
		Dim dbForeignKeys As List(Of ForeignKeyInfo) = table.GetForeignKeys(logger).EmptyIfNull().ToList()
		Dim matchedConstraints As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

		For Each modelKey In modelKeys
			Dim row As New ModelKeyDiff(model, tableName, modelKey.KeyType, modelKey.Name, New KeyDiffSide(modelKey.Columns, modelKey.ReferencedModel, modelKey.ReferencedColumns))

			' Key types are matched as exact strings; any type other than these two is handled
			' as a foreign key.
			If modelKey.KeyType = "PRIMARY KEY" Then
				If dbColumns.Count > 0 Then
					' Database-side primary and business keys carry no reference:
					' ReferencedModel stays Nothing and the empty list becomes DBNull in the
					' output.
					row.DbSide = New KeyDiffSide(dbColumns, Nothing, New List(Of String))

					If Not SameColumns(modelKey.Columns, dbColumns) Then
						row.Add("warning", ColumnsCode)
					End If
				End If
			ElseIf modelKey.KeyType = "BUSINESS KEY" Then
				Dim dbConstraint As ConstraintInfo = table.FindConstraint(modelKey.Name, logger)

				If dbConstraint IsNot Nothing Then
					row.DbSide = New KeyDiffSide((From c In dbConstraint.Columns Select c.ColumnName).ToList(), Nothing, New List(Of String))

					If Not SameColumns(modelKey.Columns, row.DbSide.Columns) Then
						row.Add("warning", ColumnsCode)
					End If
				End If
			Else
				Dim dbForeignKey As ForeignKeyInfo = dbForeignKeys.FirstOrDefault(Function(f) f.ConstraintName.Equals(modelKey.Name, StringComparison.OrdinalIgnoreCase))

				If dbForeignKey IsNot Nothing Then
					' The constraint is recorded so the extra-key pass below skips it.
					matchedConstraints.Add(dbForeignKey.ConstraintName)
					row.DbSide = DbForeignKeySide(dbForeignKey)

					If Not SameColumns(modelKey.Columns, row.DbSide.Columns) Then
						row.Add("warning", ColumnsCode)
					End If

					' The model's referenced model is normalised to a full identifier name so
					' it can be compared with the database's referenced table full name.
					If Not modelKey.ReferencedModel.ToIdentifier().FullName.Equals(row.DbSide.ReferencedModel, StringComparison.OrdinalIgnoreCase) Then
						row.Add("warning", ReferencedModelCode)
					End If

					' Referenced columns are compared only when the model lists some; an empty
					' model list accepts whatever the database references.
					If modelKey.ReferencedColumns.Count > 0 AndAlso Not SameColumns(modelKey.ReferencedColumns, row.DbSide.ReferencedColumns) Then
						row.Add("warning", ReferencedColumnsCode)
					End If
				End If
			End If

			' DbSide is still Nothing only when no database counterpart was found for this key
			' type and name.
			If row.DbSide Is Nothing Then
				row.Add("error", "missing_in_db")
			End If

			rows.Add(row)
		Next

		' A database primary key is reported as extra only when the model declares none; a
		' declared primary key was already compared against dbColumns above.
		If dbColumns.Count > 0 AndAlso Not modelKeys.Any(Function(k) k.KeyType = "PRIMARY KEY") Then
			rows.Add(ExtraKey(model, tableName, "PRIMARY KEY", Nothing, New KeyDiffSide(dbColumns, Nothing, New List(Of String))))
		End If

		' With no declared business key, the database is probed under the name from
		' table.BusinessKeyName(), since there is no model name to search by.
		If Not modelKeys.Any(Function(k) k.KeyType = "BUSINESS KEY") Then
			Dim dbConstraint As ConstraintInfo = table.FindConstraint(table.BusinessKeyName(), logger)

			If dbConstraint IsNot Nothing Then
				rows.Add(ExtraKey(model, tableName, "BUSINESS KEY", dbConstraint.ConstraintName, New KeyDiffSide((From c In dbConstraint.Columns Select c.ColumnName).ToList(), Nothing, New List(Of String))))
			End If
		End If

		' Every database foreign key not matched by name in the loop above is reported as
		' extra. The set ignores case, matching the lookup that filled it.
		For Each dbForeignKey In dbForeignKeys.Where(Function(f) Not matchedConstraints.Contains(f.ConstraintName))
			rows.Add(ExtraKey(model, tableName, "FOREIGN KEY", dbForeignKey.ConstraintName, DbForeignKeySide(dbForeignKey)))
		Next

		Return rows
	End Function

	' Rows for a table that doesn't exist: the model keys have no database counterpart yet.
	Public Shared Function MissingTableRows(model As String, tableName As String, modelKeys As List(Of ModelKey)) As List(Of ModelKeyDiff)
		Dim rows As New List(Of ModelKeyDiff)

		For Each modelKey In modelKeys
			Dim row As New ModelKeyDiff(model, tableName, modelKey.KeyType, modelKey.Name, New KeyDiffSide(modelKey.Columns, modelKey.ReferencedModel, modelKey.ReferencedColumns))
			row.Add("error", "missing_table")
			rows.Add(row)
		Next

		Return rows
	End Function

	' A key found in the database with no declaration in the model script.
	Private Shared Function ExtraKey(model As String, tableName As String, keyType As String, name As String, db As KeyDiffSide) As ModelKeyDiff
		' Extra keys have no model side, so all model_* columns come out as DBNull.
		Dim row As New ModelKeyDiff(model, tableName, keyType, name, Nothing) With {.DbSide = db}
		row.Add("warning", "extra_in_db")
		Return row
	End Function

	Private Shared Function DbForeignKeySide(fk As ForeignKeyInfo) As KeyDiffSide
		Return New KeyDiffSide(fk.ColumnNames().ToList(), fk.ReferencedTableIdentifier().FullName, fk.ReferencedColumnNames().ToList())
	End Function

	' Compares column lists as sets, ignoring order and case.
	Public Shared Function SameColumns(a As IEnumerable(Of String), b As IEnumerable(Of String)) As Boolean
		Dim comparer As StringComparer = StringComparer.OrdinalIgnoreCase
		' Sorting both sides before SequenceEqual makes order and case irrelevant but keeps
		' duplicates significant: ("B", "a") equals ("A", "b"), while ("a", "a") does not
		' equal ("a").
		Return a.OrderBy(Function(c) c, comparer).SequenceEqual(b.OrderBy(Function(c) c, comparer), comparer)
	End Function

	' Builds the output table from the diff rows.
	Public Shared Function ToTable(rows As IEnumerable(Of ModelKeyDiff)) As DataTable
		' The column order of EmptyTable must match the argument order of Rows.Add below.
		Dim t As DataTable = New ModelKeyDiffsCronoView().EmptyTable

		For Each d In rows
			Dim m As KeyDiffSide = d.ModelSide
			Dim b As KeyDiffSide = d.DbSide
			' Nothing values become DBNull, and codes are joined with ", ", e.g. "columns,
			' referenced_model".
			t.Rows.Add(d.Model, d.Table, d.KeyType, If(CType(d.Name, Object), DBNull.Value),
					   JoinOrNull(m?.Columns), If(CType(m?.ReferencedModel, Object), DBNull.Value), JoinOrNull(m?.ReferencedColumns),
					   JoinOrNull(b?.Columns), If(CType(b?.ReferencedModel, Object), DBNull.Value), JoinOrNull(b?.ReferencedColumns),
					   d.Status, If(d.Codes.Count = 0, CType(DBNull.Value, Object), String.Join(", ", d.Codes)))
		Next

		Return t
	End Function

	Private Shared Function JoinOrNull(names As List(Of String)) As Object
		If names Is Nothing OrElse names.Count = 0 Then
			Return DBNull.Value
		End If

		Return CType(String.Join(", ", names), Object)
	End Function

End Class

''' <summary>
''' One side (model or database) of a key diff row.
''' </summary>
Public NotInheritable Class KeyDiffSide
	Public ReadOnly Property Columns As List(Of String)
	Public ReadOnly Property ReferencedModel As String
	Public ReadOnly Property ReferencedColumns As List(Of String)

	Public Sub New(columns As List(Of String), referencedModel As String, referencedColumns As List(Of String))
		Me.Columns = columns
		Me.ReferencedModel = referencedModel
		Me.ReferencedColumns = referencedColumns
	End Sub

	Public Function Text() As String
		Dim t As String = String.Join(", ", Columns)

		If ReferencedModel IsNot Nothing Then
			' Example: columns (a, b) referencing dim.x (id) give "a, b -> dim.x (id)";
			' without referenced columns the parentheses are omitted.
			t &= $" -> {ReferencedModel}{If(ReferencedColumns.Count = 0, "", $" ({String.Join(", ", ReferencedColumns)})")}"
		End If

		Return t
	End Function

End Class

''' <summary>
''' One key row of the ModelKeyDiffsCronoView: the model declaration on one side and
''' the actually existing database key on the other (Nothing if missing in the database).
''' </summary>
Public NotInheritable Class ModelKeyDiff
	Public ReadOnly Property Model As String
	Public ReadOnly Property [Table] As String
	Public ReadOnly Property [KeyType] As String
	Public ReadOnly Property Name As String
	Public ReadOnly Property ModelSide As KeyDiffSide
	Public Property DbSide As KeyDiffSide
	Public Property Status As String = "ok"
	Public ReadOnly Property Codes As New List(Of String)

	Public Sub New(model As String, [table] As String, keyType As String, name As String, modelSide As KeyDiffSide)
		Me.Model = model
		Me.Table = [table]
		Me.KeyType = keyType
		Me.Name = name
		Me.ModelSide = modelSide
	End Sub

	Public Sub Add(status As String, code As String)
		' Status precedence: "error" always overwrites, and "warning" only replaces "ok", so a
		' later warning never downgrades an error. Codes accumulate either way, e.g. a warning
		' "columns" followed by an error "missing_in_db" gives status "error" and differences
		' "columns, missing_in_db".
		If status = "error" OrElse Me.Status = "ok" Then
			Me.Status = status
		End If

		Codes.Add(code)
	End Sub

End Class
