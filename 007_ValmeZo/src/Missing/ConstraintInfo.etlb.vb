Imports Sydadex.Sql

' Members the ETL editor's constraint and foreign key nodes call.
Partial Public Class ConstraintInfo

    ''' <summary>The constraint as the properties of its tree node show it: type, name and columns.</summary>
    Public ReadOnly Property Description As String
        Get
            Return $"{ConstraintType} {ConstraintName} ({Columns.EmptyIfNull.Select(Function(c) c.ColumnName).JoinComma})"
        End Get
    End Property

End Class

Partial Public Class DropTableConstraintAction

    ''' <summary>Drops a foreign key (ALTER TABLE .. DROP CONSTRAINT name on the key's table).</summary>
    Public Sub New(fk As ForeignKey)
        Me.New(fk.Table, New TableIndex With {.Name = fk.Name, .HasConstraint = True})
    End Sub

End Class
