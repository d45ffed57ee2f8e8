Imports Sydadex.Sql

''' <summary>
''' The statements on the row of an ITableRow in its table, found by its primary key properties (PkProperties); as in
''' InsertBuilder, every value goes as a variable (@p0, @p1 ...) of the context the statement runs with.
''' </summary>
Public MustInherit Class RowBuilder
    Inherits InsertBuilder

    Protected ReadOnly KeyColumns As New List(Of Integer)

    Protected Sub New(row As ITableRow, withColumns As Boolean)
        MyBase.New(row.GetTableIdentifier)
        Dim keys = row.PkProperties.ToList
        For Each prop In keys
            KeyColumns.Add(Columns.Count)
            AddColumn(prop.Name, prop.GetValue(row))
        Next
        If withColumns Then
            For Each prop In row.GetType.GetAllProperties.Where(Function(p) Not keys.Any(Function(k) k.Name = p.Name))
                AddColumn(prop.Name, prop.GetValue(row))
            Next
        End If
    End Sub

    Protected Function KeyCondition(Optional tableAlias As String = Nothing) As String
        Dim prefix = If(tableAlias Is Nothing, "", tableAlias & ".")
        Return KeyColumns.Select(Function(i) $"{prefix}{Columns(i).EncorchetaSiToca} = @{ParameterName(i)}").JoinAND
    End Function

End Class

''' <summary>SELECT of the row with the key of the given row.</summary>
Public Class SelectBuilder
    Inherits RowBuilder

    Public Sub New(row As ITableRow)
        MyBase.New(row, False)
    End Sub

    Public Overrides ReadOnly Property RenreVo As String
        Get
            Return $"SELECT * FROM {Table.FullName} WHERE {KeyCondition()}"
        End Get
    End Property

End Class

''' <summary>DELETE of the row with the key of the given row.</summary>
Public Class DeleteBuilder
    Inherits RowBuilder

    Public Sub New(row As ITableRow)
        MyBase.New(row, False)
    End Sub

    Public Overrides ReadOnly Property RenreVo As String
        Get
            Return $"DELETE FROM {Table.FullName} WHERE {KeyCondition()}"
        End Get
    End Property

End Class

''' <summary>MERGE of the row: updated where its key is found, inserted where it is not.</summary>
Public Class MergeBuilder
    Inherits RowBuilder

    Public Sub New(row As ITableRow)
        MyBase.New(row, True)
    End Sub

    Public Overrides ReadOnly Property RenreVo As String
        Get
            Dim names = Columns.Select(Function(c) c.EncorchetaSiToca).ToList
            Dim source = Columns.Select(Function(c, i) $"@{ParameterName(i)} AS {names(i)}").JoinComma
            Dim keys = KeyColumns.Select(Function(i) $"t.{names(i)} = s.{names(i)}").JoinAND
            Dim sets = names.Where(Function(n, i) Not KeyColumns.Contains(i)).Select(Function(n) $"{n} = s.{n}").ToList
            Dim sb As New Text.StringBuilder
            sb.AppendLine($"MERGE INTO {Table.FullName} AS t USING ROWS (({source})) s ON {keys}")
            If sets.Count > 0 Then sb.AppendLine($"WHEN MATCHED THEN UPDATE SET {sets.JoinComma}")
            sb.Append($"WHEN NOT MATCHED THEN INSERT ({names.JoinComma}) VALUES ({names.Select(Function(n) "s." & n).JoinComma})")
            Return sb.ToString
        End Get
    End Property

End Class
