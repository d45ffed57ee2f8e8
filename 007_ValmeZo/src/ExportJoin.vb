' Describes a join to a parent table, with explicit column lists for each side, and can render it
' as an ALTER TABLE statement that adds a foreign key.
Imports Sydadex.Sql
<SDL("EXPORT JOIN", SerializationModes.FullExtended)> _
Public Class ExportJoin
    Implements IJoinModel

    Public Property ParentName As String Implements IJoinModel.ParentName

    ''' <summary>
    ''' It should be used specific columns instead all.
    ''' </summary>
    Public Property UsingColumnsTable1 As IEnumerable(Of String)
    Public Property UsingColumnsTable2 As IEnumerable(Of String)

    Public Property IsNullable As Boolean Implements IJoinModel.IsNullable

    Public Function CreateForeignKeysSql(table1 As IIdentifier, table2 As IIdentifier) As String
        Dim fields1 = UsingColumnsTable1.EmptyIfNull().Select(Function(col) col.Encorcheta()).JoinComma()
        Dim fields2 = UsingColumnsTable2.EmptyIfNull().Select(Function(col) col.Encorcheta()).JoinComma()
        ' Columns pair up by position between the two lists, so their orders must match. A list
        ' left as Nothing yields empty parentheses.
        Return $"ALTER TABLE {table1.FullName} ADD IF NOT EXISTS FOREIGN KEY ({fields1}) REFERENCES {table2?.FullName}({fields2})"
    End Function
End Class
