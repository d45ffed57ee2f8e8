Imports Sydadex.Sql

Partial Public Class TableInfo

    ''' <summary>
    ''' The ALTER TABLE that adds to this existing table the columns of the load it lacks (RenreVo ALTER TABLE t (col
    ''' type, ...) adds them); Nothing when it has them all.
    ''' </summary>
    Public Function AlterTableColumnAsQuery(etl As IEtlStatement, columns As IEnumerable(Of IColumn), context As TranspileContext) As String
        Dim existing = Me.Columns.Select(Function(c) c.Name).ToHashSet(StringComparer.OrdinalIgnoreCase)
        Dim missing = columns.Where(Function(c) c.HasDataType AndAlso c.ComputedExpression Is Nothing AndAlso Not existing.Contains(c.Name)).
            Select(Function(c) c.TypeNullableDefinition).ToList
        If missing.Count = 0 Then Return Nothing
        Return $"ALTER TABLE {Identifier.FullName} ({missing.JoinComma})"
    End Function

End Class
