''' <summary>
''' Renders a CHECK constraint as CHECK followed by its predicate list in parentheses. Default names
''' are CHECK plus the table's full name passed through Supress("[]"). The column form appends the
''' column name through Entreparentesis.
''' </summary>
Friend Class CheckConstraint
    Inherits Constraint
    Public Property Predicate As PredicateList
    Sub New(pred As PredicateList)
        Me.Predicate = pred
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        Return $"CHECK ({Predicate.Code(config)})"
    End Function
    Overrides Function DefaultName(table As TableName, col As IColumn) As String
        Return DefaultName(table) & col.Name().Entreparentesis
    End Function
    Overrides Function DefaultName(table As TableName) As String
        Return $"CHECK {table.FullName.Supress("[]")}"
    End Function
    Overrides Function ConstraintName() As String
        Return "ccc"
    End Function
End Class
