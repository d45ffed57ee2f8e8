''' <summary>
''' Represents a CHECK constraint whose code wraps its predicate list in CHECK (...), and whose
''' default names come from the table's full name with brackets removed, plus the column name for a
''' column constraint.
''' </summary>
Friend Class CheckConstraint
  Inherits Constraint

  Public Property Predicate As PredicateList

  Public Sub New(pred As PredicateList)
    Me.Predicate = pred
  End Sub

  Friend Overrides Function Code(config As Config) As SqlString
    Return $"CHECK ({Me.Predicate.Code(config)})"
  End Function

  Public Overrides Function DefaultName(table As TableName, col As IColumn) As String
    ' Appends the column name, passed through Entreparentesis, to the table-level default name.
    Return DefaultName(table) & col.Name.Entreparentesis
  End Function

  Public Overrides Function DefaultName(table As TableName) As String
    Return $"CHECK {table.FullName.Supress("[]")}"
  End Function

  Public Overrides Function ConstraintName() As String
    Return "ccc"
  End Function

End Class
