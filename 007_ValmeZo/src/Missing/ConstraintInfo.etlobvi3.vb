Imports Sydadex.Sql

' ConstraintInfo is the constraint its callers (the ETL engine's DropTableConstraintsAction, the ETL editor's drop
' panels) list from TableInfo.GetConstraints: the names they read, over the columns of the constraints view.
Partial Public Class ConstraintInfo

    Public ReadOnly Property Name As String
        Get
            Return ConstraintName
        End Get
    End Property

    ' Read from the row (the constraints view's is_primary_key / is_foreign_key columns).
    Public Property IsPrimaryKey As Boolean
    Public Property IsForeignKey As Boolean

End Class

Partial Public Class DropTableConstraintAction

    ''' <summary>Drops a constraint read from the database (ALTER TABLE .. DROP CONSTRAINT name).</summary>
    Public Sub New(table As IIdentifier, constraint As ConstraintInfo)
        Me.New(table, New TableIndex With {.Name = constraint.ConstraintName, .IsPrimary = constraint.IsPrimaryKey, .HasConstraint = True})
    End Sub

End Class
