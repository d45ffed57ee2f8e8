''' <summary>
''' Orders DataRows by the field of one display column, ascending or descending according to that
''' column's sort mode. Sort starts an ordering and SortThen adds this column as a further key to an
''' existing ordering, so several selectors can be chained for a multi-column sort.
''' </summary>
Public Class OrderRowsByColumnSelector

    Private ReadOnly Field As String
    Private ReadOnly UseValueList As Boolean
    Private ReadOnly IsDescending As Boolean
    Private ReadOnly ValueList As List(Of Object)


    Public Sub New(col As IDisplayColumn)
        Field = col.FieldName
        UseValueList = col.HasListOfValues
        IsDescending = col.SortMode = OrderMode.Desc
        ValueList = col.ListOfValues
    End Sub

    Public Function Sort(rows As IEnumerable(Of DataRow)) As IOrderedEnumerable(Of DataRow)
        If IsDescending Then
            Return rows.OrderByDescending(AddressOf RowsOrderValueSelector)
        Else
            Return rows.OrderBy(AddressOf RowsOrderValueSelector)
        End If
    End Function

    Public Function SortThen(rows As IOrderedEnumerable(Of DataRow)) As IOrderedEnumerable(Of DataRow)
        If IsDescending Then
            Return rows.ThenByDescending(AddressOf RowsOrderValueSelector)
        Else
            Return rows.ThenBy(AddressOf RowsOrderValueSelector)
        End If
    End Function

    Private Function RowsOrderValueSelector(row As DataRow) As Object
        Dim val As Object = row(Field)

        ' DBNull is turned into Nothing so that null cells compare as Nothing and can match a
        ' Nothing entry in the value list.
        If val Is DBNull.Value Then
            val = Nothing
        End If

        If UseValueList Then
            ' With a value list, rows sort by their position in that list, and values missing from
            ' it get -1, so they come first in ascending order. For example, with the list
            ' {"High","Low"}, "High" gives 0, "Low" gives 1 and "Other" gives -1.
            Return ValueList.IndexOf(val)
        Else
            Return val
        End If
    End Function

End Class
