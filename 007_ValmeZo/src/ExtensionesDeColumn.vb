' Extension methods that describe table columns as SQL-like text and test for column kinds.
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql
Imports System.Data

Public Module ExtensionesDeColumn
    <Extension> Public Function UniqueIndexType(c As IColumn) As String
        Dim properties As New List(Of String)
        ' When both flags are set, UNIQUE wins. CLUSTERED is written only after a uniqueness
        ' keyword, as in UNIQUE CLUSTERED. With neither flag there are no words to return.
        If c.IsUnique() Or c.IsNonUnique() Then
            properties.Add(If(c.IsUnique, "UNIQUE", "NONUNIQUE"))
            If c.IsClustered Then properties.Add("CLUSTERED")
        End If
        Return properties.JoinSpace.NullIfEmpty
    End Function

    <Extension> Public Function IsRowVersion(column As DataColumn) As Boolean
        ' A column with no schema row gives an empty type name, so the result is False.
        Dim dataTypeFullName As String = (column.GetSchemaRow()?.DataTypeTypeFromSchemaRow.FullName).EmptyIfNull
        Return column.DataType Is GetType(Byte()) AndAlso dataTypeFullName = "timestamp"
    End Function

    <Extension> Public Function GetNameWithDataType(column As ICommonTableColumn) As String
        ' For example, Id of type int, identity and not nullable gives Id int IDENTITY NOT NULL.
        Dim properties As New List(Of String)({column.Name, column.DataType})
        If column.IsIdentity Then properties.Add("IDENTITY")
        properties.Add(If(column.IsNullable, "NULL", "NOT NULL"))
        Return properties.Join(" ")
    End Function

    <Extension> Public Function IsCalculatedColumn(column As ITableColumn) As Boolean
        Return column.Expression IsNot Nothing
    End Function
End Module
