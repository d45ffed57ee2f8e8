' Column and row helpers for System.Data tables. Values is the common source for every column
' aggregate: it reads one column's cells from the given rows, or from the column's own table when
' no rows are passed, after SkipDeleted. NotNullValues passes those cells through SkipDbNulls, and
' Sum, Min, Max, Count, CountDistinct and Avg build on that. The DistinctValues overloads all end
' in the column overload, which works on Values rather than NotNullValues. The row helpers either
' copy every cell into an ExpressionDictionary keyed by column name, which CronoDeserialize then
' deserializes, or read one cell converted to a requested type.
Imports Mayormente.Json
Imports System.Runtime.CompilerServices

Public Module ExtensionesDeDataColumn

    ''' <summary>
    ''' Devuelve todos los valores incluyendo Nothing
    ''' </summary>
    ''' <param name="dc"></param>
    ''' <param name="rows"></param>
    ''' <returns></returns>
    <Extension>
    Public Function Values(dc As DataColumn, Optional rows As IEnumerable(Of DataRow) = Nothing) As IEnumerable(Of Object)

        If rows Is Nothing Then

            ' With no rows given, the column's own table rows are used; a null column or a column
            ' without a table reaches EmptyIfNull as Nothing instead of failing here.
            rows = From row As DataRow In CType(dc?.Table?.Rows, IEnumerable).EmptyIfNull

        End If

        ' The query is lazy, so rows are read only when the caller enumerates; row(dc) expects
        ' every row to belong to the column's table.
        Return From row As DataRow In rows.SkipDeleted Select row(dc)

    End Function

    ''' <summary>
    ''' Puede no incluir a Nothing
    ''' </summary>
    ''' <param name="dt"></param>
    ''' <param name="columnName"></param>
    ''' <returns></returns>
    <Extension>
    Public Function DistinctValues(dt As DataTable, columnName As String) As List(Of Object)

        Return dt.DataRows.DistinctValues(columnName)

    End Function

    <Extension>
    Public Function DistinctValues(dc As DataColumn, Optional rows As IEnumerable(Of DataRow) = Nothing) As List(Of Object)

        Return dc.Values(rows).Distinct.ToList

    End Function

    ''' <summary>
    ''' Puede no incluir a Nothing
    ''' </summary>
    ''' <param name="rows"></param>
    ''' <param name="columnName"></param>
    ''' <returns></returns>
    <Extension>
    Public Function DistinctValues(rows As IEnumerable(Of DataRow), columnName As String) As List(Of Object)

        ' The table comes from the first row left after SkipDeleted, so an empty sequence, or one
        ' whose rows are all skipped, gives an empty list instead of an exception.
        Dim dt = rows.SkipDeleted.FirstOrDefault?.Table

        If dt IsNot Nothing AndAlso dt.Columns.Contains(columnName) Then

            ' The whole row sequence is passed on, not only the first row, and Values applies
            ' SkipDeleted to it again.
            Return rows.FirstOrDefault.Table.Columns(columnName).DistinctValues(rows)

        End If

        Return New List(Of Object)

    End Function


    ''' <summary>
    ''' Devuelve todos los valores sin incluir a Nothing
    ''' </summary>
    ''' <param name="dc"></param>
    ''' <param name="rows"></param>
    ''' <returns></returns>
    <Extension>
    Public Function NotNullValues(dc As DataColumn, Optional rows As IEnumerable(Of DataRow) = Nothing) As IEnumerable(Of Object)

        Return dc.Values(rows).SkipDbNulls

    End Function

    <Extension>
    Public Function Sum(dc As DataColumn, Optional rows As IEnumerable(Of DataRow) = Nothing) As Object

        Return dc.NotNullValues(rows).SumValues

    End Function

    <Extension>
    Public Function Min(dc As DataColumn, Optional rows As IEnumerable(Of DataRow) = Nothing) As Object

        Return dc.NotNullValues(rows).MinValue

    End Function

    <Extension>
    Public Function Max(dc As DataColumn, Optional rows As IEnumerable(Of DataRow) = Nothing) As Object

        Return dc.NotNullValues(rows).MaxValue

    End Function

    <Extension>
    Public Function Count(dc As DataColumn, Optional rows As IEnumerable(Of DataRow) = Nothing) As Integer

        Return dc.NotNullValues(rows).Count

    End Function

    <Extension>
    Public Function CountDistinct(dc As DataColumn, Optional rows As IEnumerable(Of DataRow) = Nothing) As Integer

        Return dc.NotNullValues(rows).Distinct.Count

    End Function

    <Extension>
    Public Function Avg(dc As DataColumn, Optional rows As IEnumerable(Of DataRow) = Nothing) As Object

        ' DBNull cells count toward neither side: cells 2, DBNull and 4 give Sum 6 and Count 2, so
        ' Maths.Divide receives 6 and 2.
        Return Maths.Divide(dc.Sum(rows), dc.Count(rows))

    End Function

    ''' <summary>Marks the column (an entry in its ExtendedProperties).</summary>
    <Extension>
    Public Sub SetExtendedMark(dc As DataColumn, mark As String)
        ' The stored value is always True; HasExtendedMark checks only whether the key is present,
        ' so setting a mark twice just overwrites the entry.
        dc.ExtendedProperties(mark) = True
    End Sub

    <Extension>
    Public Function HasExtendedMark(dc As DataColumn, mark As String) As Boolean
        Return dc.ExtendedProperties.ContainsKey(mark)
    End Function

End Module

Public Module ExtensionesDeDataRow

    <Extension>
    Friend Function CronoDeserialize(Of T)(dr As DataRow) As T

        Return dr.ToExpressionDictionary.SydadexDeserialize(Of T)

    End Function

    <Extension>
    Public Function ToExpressionDictionary(dr As DataRow) As ExpressionDictionary

        Dim expDic As New ExpressionDictionary

        For Each dc As DataColumn In dr.Table.Columns

            ' Each column becomes an entry with its raw cell value, DBNull included, because no
            ' filtering happens here.
            expDic.SetItem(dc.ColumnName, dr.Item(dc))

        Next

        Return expDic

    End Function

    ''' <summary>The cell of the column as T; the default given (Nothing by default) for DBNull.</summary>
    <Extension>
    Public Function GetItem(Of T)(dr As DataRow, columnName As String, Optional defaultValue As T = Nothing) As T
        Dim v = dr(columnName)
        ' DBNull returns defaultValue before any conversion, so GetItem(Of Integer)(row, "Qty",
        ' -1) gives -1 for an empty cell; other values go through CreateFrom on the target type.
        If v Is DBNull.Value Then Return defaultValue
        Return CType(GetType(T).CreateFrom(v), T)
    End Function

End Module
