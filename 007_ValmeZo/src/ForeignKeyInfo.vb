' Turns foreign-key metadata rows into ForeignKeyInfo objects that can describe, compare and drop
' a constraint. Create reads two result sets, one row per key and one row per key column, and
' hands each key row plus its matching column rows to the constructor. The inherited constructor
' fills the scalar properties from the key row, and this constructor builds the ordered column
' list. NeedsAlteration compares a loaded key with the key a goal column expects, and the
' identifier helpers feed DropSql and ParentName.
Imports Sydadex.Sql

Public Class ForeignKeyInfo

  Inherits ValmeZo.ItemInfo

  Implements IJoinModel

  Public Sub New(row As DataRow, fkrows As IEnumerable(Of DataRow))
    MyBase.New(row)
    ' Columns are sorted by Position here, so the first entry is the lowest position and
    ' ColumnNames and ReferencedColumnNames line up pairwise.
    Columns = fkrows _
      .Select(Function(fkRow) New With {fkRow, .col = New ForeignKeyColumnInfo(fkRow)}) _
      .OrderBy(Function(a) a.col.Position) _
      .Select(Function(a) a.col) _
      .ToList()
    ' Nullability is taken only from the first column. With no column rows, the null-conditional
    ' yields Nothing, which is passed to ByDefaultFalse.
    IsNullable = (Columns.FirstOrDefault()?.IsNullable).ByDefaultFalse
  End Sub

  Public Property DatabaseName As String
  Public Property SchemaName As String
  Public Property TableName As String
  Public Property ConstraintName As String

  'update and delete rule
  Public Property UpdateRule As String
  Public Property DeleteRule As String

  Public Property IsNullable As Boolean Implements IJoinModel.IsNullable

  Public Property ReferencedSchemaName As String
  Public Property ReferencedTableName As String

  Public Property Columns As IEnumerable(Of ForeignKeyColumnInfo)

  Public ReadOnly Property ParentName As String Implements IJoinModel.ParentName
    Get
      ' The identifier is built from bracketed parts. For example, schema dbo and table Orders
      ' give "[dbo].[Orders]" before ToIdentifier.
      Return ReferencedTableIdentifier.FullName
    End Get
  End Property

  Public Function DropSql() As String
    Return DropForeignKeySql(TableIdentifier, ConstraintName)
  End Function


  Public Function TableIdentifier() As Sydadex.Sql.IIdentifier
    Return String.Format("[{0}].[{1}]", SchemaName, TableName).ToIdentifier
  End Function

  Public Function ReferencedTableIdentifier() As Sydadex.Sql.IIdentifier
    Return String.Format("[{0}].[{1}]", ReferencedSchemaName, ReferencedTableName).ToIdentifier
  End Function

  ''' <summary>
  ''' Any rule text other than the four listed, including empty or Nothing, maps to 0, which is not
  ''' one of the named options.
  ''' </summary>
  Public Function OnDeleteOption() As Sydadex.Sql.OnDeleteOptions
    If DeleteRule.IsNullOrEmpty Then
      Return 0
    ElseIf DeleteRule = "NO ACTION" Then
      Return OnDeleteOptions.NoAction
    ElseIf DeleteRule = "CASCADE" Then
      Return OnDeleteOptions.Cascade
    ElseIf DeleteRule = "SET NULL" Then
      Return OnDeleteOptions.SetNull
    ElseIf DeleteRule = "SET DEFAULT" Then
      Return OnDeleteOptions.SetDefault
    Else
      Return 0
    End If

  End Function


  ''' <summary>
  ''' Returns True when the constraint name differs or the delete behaviour differs. A goal column
  ''' with no foreign key never asks for alteration.
  ''' </summary>
  Friend Function NeedsAlteration(table As TableInfo, goalColumn As IColumn) As Boolean
    Dim goalfk = goalColumn.ForeignKey
    If goalfk Is Nothing Then Return False

    Dim goalFkName As String = goalfk.GetForeignKeyName(table.Identifier, goalColumn.Name)
    Dim goalOnDelete = goalfk.OnDeleteOption
    ' A goal with no delete option counts as NoAction. If the loaded DeleteRule is empty,
    ' OnDeleteOption() returns 0, which differs from NoAction, so the result is True.
    If goalOnDelete = 0 Then goalOnDelete = OnDeleteOptions.NoAction
    Return goalFkName <> ConstraintName OrElse
            goalOnDelete <> OnDeleteOption()

  End Function


  Public Function ColumnNames() As IEnumerable(Of String)
    Return Columns _
      .OrderBy(Function(c) c.Position) _
      .Select(Function(c) c.ColumnName)
  End Function

  Public Function ReferencedColumnNames() As IEnumerable(Of String)
    Return Columns _
      .OrderBy(Function(c) c.Position) _
      .Select(Function(c) c.ReferencedColumnName)
  End Function

  Public Shared Function Create(ds As Sydadex.Sql.IDataSource, filter As String, logger As Logger) As IEnumerable(Of ForeignKeyInfo)
    Dim fkschema As String = "schema_name"
    Dim fkconstraint_name As String = "constraint_name"
    Const KeyTableName As String = "sydadex.foreign_keys"
    Dim msgMetadata = String.Format(ValmeZo.Language.Literals.ReadMetadataColonParameter, KeyTableName)
    Dim metaDataFkSql = $"SELECT * FROM {GetName(GetType(ForeignKeysCronoView))}"
    Dim metaDataCols = $"SELECT * FROM {GetName(GetType(ForeignKeyColumnsCronoView))}"
    ' The same filter line is put in front of both queries, so the column rows are restricted the
    ' same way as the key rows.
    If Not filter Is Nothing Then
      metaDataFkSql = $"SELECT WHERE {filter}{vbNewLine}{metaDataFkSql}"
      metaDataCols = $"SELECT WHERE {filter}{vbNewLine}{metaDataCols}"
    End If
    Dim queryFks = metaDataFkSql.ToQueryStatement(msgMetadata)
    Dim queryCols = metaDataCols.ToQueryStatement(msgMetadata)
    Dim fks As DataTable = ds.ExecuteQuery(queryFks)
    Dim fkcols_rows = ds.ExecuteQuery(queryCols)
    Dim ret As New List(Of ForeignKeyInfo)
    For Each fkRow In fks.DataRows
      Dim fkschema_name As String = fkRow.GetItem(Of String)(fkschema)
      Dim f_constraint_name As String = fkRow.GetItem(Of String)(fkconstraint_name)
      ' Column rows are matched to a key by schema name and constraint name together. The table
      ' name is not part of the match.
      Dim fkColsRowsForThisFk = fkcols_rows.DataRows _
                .Where(Function(row2) row2.GetItem(Of String)(fkschema) = fkschema_name And
                  row2.GetItem(Of String)(fkconstraint_name) = f_constraint_name).ToList

      Dim colsForThisFk As New ForeignKeyInfo(fkRow, fkColsRowsForThisFk)
      ret.Add(colsForThisFk)
    Next
    'Ordering by constraint name may provide returned objects in a more predictable order
    Return ret.OrderBy(Function(it) it.ConstraintName).ToList
  End Function


End Class
