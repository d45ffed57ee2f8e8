' Represents one table constraint read from a metadata row, with its own columns. IsBkEqual
' compares those columns with a wanted set of key columns, and DropConstraintSql builds the
' statement that removes the constraint.
Imports Sydadex.Sql

Public Class ConstraintInfo
  Inherits ItemInfo

  Public Property DatabaseName As String
  Public Property SchemaName As String
  Public Property ConstraintName As String
  Public Property TableName As String
  Public Property ConstraintType As String
  Public Property Columns As List(Of ConstraintColumnsInfo)

  Public Sub New(row As DataRow, columns As IEnumerable(Of ConstraintColumnsInfo))
    MyBase.New(row)
    ' Matches on this instance's constraint, schema and table names, so they must already hold
    ' values when MyBase.New returns; the result is ordered by Position.
    Me.Columns = columns.Where(Function(c) c.ConstraintName = ConstraintName And c.SchemaName = SchemaName And c.TableName = TableName).OrderBy(Function(c) c.Position).ToList
  End Sub

  Function TableIdentifier() As IIdentifier
    Return $"[{SchemaName}].[{TableName}]".ToIdentifier
  End Function

  Public Function DropConstraintSql() As String
    ' Doubling ] keeps the name inside one bracket pair, so a]b becomes [a]]b]; a null name yields
    ' [].
    Return $"ALTER TABLE {TableIdentifier().FullName} DROP CONSTRAINT [{If(ConstraintName, "").Replace("]", "]]")}]"
  End Function

  Friend Function IsBkEqual(table As TableInfo, bks As IEnumerable(Of IColumn), engine As EngineContext) As Boolean
    Dim log = engine.Logger
    Dim bkNames = bks.EmptyIfNull.Select(Function(bk) bk.Name.EncorchetaSiToca).Ordered.JoinComma
    Dim constraintColumns = Me.Columns.Select(Function(c) c.ColumnName.EncorchetaSiToca).Ordered.JoinComma
    ' Any difference in names or count returns False before any column is checked.
    If bkNames <> constraintColumns Then Return False
    For Each bk In bks
      Dim column = table.FindColumn(bk.Name, log)
      If column Is Nothing OrElse column.NeedsAlteration(table, bk, engine) Then Return False
    Next
    Return True
  End Function

End Class
