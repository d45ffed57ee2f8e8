' Models a table's foreign key constraint, built either from a ForeignKeyInfo or from explicit
' values. The two column lists are parallel: position i of ColumnNames references position i of
' ReferencedColumnNames, and SetDescriptionRelations pairs them that way to link child rows to
' parents. GetProblems checks a stored key against the table's current keys.
Imports Sydadex.Sql
' <summary>
' Define una clave ajena de una columna de una tabla
' </summary>
Public Class ForeignKey
  Implements IForeignKey

  Public Sub New()
  End Sub

  Public Sub New(fk As ForeignKeyInfo)
    Table = fk.TableIdentifier
    Name = fk.ConstraintName
    ' Both name lists are projected from the same fk.Columns sequence, which keeps each column
    ' aligned with the column it references.
    ColumnNames = fk.Columns.Select(Function(c) c.ColumnName).ToList
    ReferencedTableName = fk.ReferencedTableIdentifier.FullName
    ReferencedColumnNames = fk.Columns.Select(Function(c) c.ReferencedColumnName).ToList
    IsNullable = fk.IsNullable
    UpdateRule = fk.UpdateRule
    DeleteRule = fk.DeleteRule
  End Sub

  Public Sub New(table As IIdentifier, name As String, tableColumns As IEnumerable(Of String), referencedTableName As String, referencedColumns As IEnumerable(Of String), isNullable As Boolean, updateRule As String, deleteRule As String)
    Me.Table = table
    Me.Name = name
    Me.ColumnNames = tableColumns
    Me.ReferencedTableName = referencedTableName
    Me.ReferencedColumnNames = referencedColumns
    Me.IsNullable = isNullable
    Me.UpdateRule = updateRule
    Me.DeleteRule = deleteRule
  End Sub

  Public Const NO_ACTION_RULE As String = "NO ACTION"

  Property Table As IIdentifier

  Property Name As String Implements IForeignKey.Name

  Property ReferencedTableName As String Implements IForeignKey.ReferencedTableName

  Property ColumnNames As IEnumerable(Of String) Implements IForeignKey.ColumnNames

  Property ReferencedColumnNames As IEnumerable(Of String) Implements IForeignKey.ReferencedColumnNames

  ' <summary>
  ' Indica si la columna acepta nulos
  ' </summary>
  Property IsNullable As Boolean Implements IForeignKey.IsNullable

  Public ReadOnly Property IsSelfRelationed As Boolean
    Get
      ' True when the referencing table's full name equals the stored referenced name, so both
      ' must be written in the same form.
      Return Table.FullName = ReferencedTableName
    End Get
  End Property

  Property [UpdateRule] As String Implements IForeignKey.UpdateRule

  Property [DeleteRule] As String Implements IForeignKey.DeleteRule

  Function HasDeleteRule() As Boolean
    ' Any rule text other than exactly "NO ACTION" counts as a rule, including Nothing, which VB
    ' string comparison treats as empty.
    Return [DeleteRule] <> NO_ACTION_RULE
  End Function

  Function HasUpdateRule() As Boolean
    Return [UpdateRule] <> NO_ACTION_RULE
  End Function

#Region "IForeignKey"

  Public Overrides Function ToString() As String
    Return Name
  End Function

  Function DropSentence() As String
    Return Table.DropForeignKeySql(Name)
  End Function

  Public Sub SetDescriptionRelations(parents As IEnumerable(Of RowDescription), children As IEnumerable(Of RowDescription))
    Dim listColumnNames As List(Of String) = ColumnNames.ToList
    Dim listReferencedColumns As List(Of String) = ReferencedColumnNames.ToList
    For Each son As RowDescription In children
      ' Each child's ParentRow is overwritten with the first parent for which IsEqual holds
      ' between son.Row(ColumnNames(index)) and p.Row(ReferencedColumnNames(index)) for the
      ' indices Range yields, or with Nothing when no parent qualifies.
      son.ParentRow = parents.FirstOrDefault(
      Function(p) Range(listColumnNames.Count, 0).All(
        Function(index) Global.ValmeZo.ExtensionesDeObject.IsEqual(son.Row(listColumnNames(index)), p.Row(listReferencedColumns(index)))))
    Next
  End Sub

  Public Iterator Function GetProblems(dbTable As ICommonTable) As IEnumerable(Of String)
    ' DirectCast requires the key found by name to be a ForeignKey, and any other IForeignKey
    ' implementation throws InvalidCastException.
    Dim fk As ForeignKey = DirectCast(dbTable.ForeignKeys.FirstOrDefault(Function(c) c.Name = Me.Name), ForeignKey)
    If fk Is Nothing Then
      Yield String.Format(Language.Literals.TheForeignKeyParameterBetweenQuotesNoLongerExists, Me.Name)
    ElseIf fk.SydadexSerialize <> Me.SydadexSerialize Then
      Yield String.Format(Language.Literals.TheForeignKeyParameterBetweenQuotesHasChangedColonParameter, Me.Name, fk.SqlDescription)
    End If
  End Function

#End Region

End Class
