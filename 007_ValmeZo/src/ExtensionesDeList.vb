' Generic list helpers for adding or moving items under conditions, replacing an item in place,
' inserting into a sorted list, and rendering rows as a Markdown pipe table. The dictionary
' overload of MarkdownTable turns each entry into a Key/Value row and passes it to the list
' overload. That overload works out column widths and formats every row, including the dash
' separator, through JoinTableValues.
Imports System.Runtime.CompilerServices
Imports System.Text
Imports Sydadex.Sql

<Extension>
Public Module ExtensionesDeList

    <Extension>
    Public Sub AddOrMoveAfter(Of TSource)(list As List(Of TSource), newItem As TSource, itemBefore As TSource)

        ' An absent item is appended at the end, whatever itemBefore is.
        If Not list.Contains(newItem) Then
            list.Add(newItem)
        ElseIf itemBefore IsNot Nothing Then
            Dim newItemIndex = list.IndexOf(newItem)
            Dim itemBeforeIndex = list.IndexOf(itemBefore)
            ' Removing newItem shifts itemBefore one place left, so inserting at its old index
            ' puts newItem right after it: [N, A, B] with itemBefore B becomes [A, B, N]. If
            ' itemBefore is absent, its index is -1 and nothing moves.
            If newItemIndex < itemBeforeIndex Then
                list.Remove(newItem)
                list.Insert(itemBeforeIndex, newItem)
            End If
        End If

    End Sub

    <Extension>
    Public Sub AddIfNotNull(Of T)(list As List(Of T), newItem As T)
        If newItem IsNot Nothing Then
            list.Add(newItem)
        End If

    End Sub

    <Extension>
    Public Sub AddIfNotExists(Of TSource)(list As List(Of TSource), newItem As TSource)
        If Not list.Contains(newItem) Then
            list.Add(newItem)
        End If

    End Sub

    <Extension>
    Public Function ContainsNull(Of T)(list As IEnumerable(Of T)) As Boolean
        Return list.Any(Function(a) a Is Nothing)
    End Function

    <Extension()>
    Public Function MarkdownTable(Of T)(dic As Dictionary(Of String, T)) As String

        Dim items As New List(Of Dictionary(Of String, String))
        For Each entry In dic
            Dim valueString = entry.Value.ToLocalString
            items.Add(New Dictionary(Of String, String) From {{"Key", entry.Key}, {"Value", valueString}})
        Next

        Return MarkdownTable(items)

    End Function

    <Extension()>
    Public Function MarkdownTable(items As List(Of Dictionary(Of String, String))) As String

        If items.Count = 0 Then Return String.Empty

        Dim rows As New List(Of List(Of String))

        ' Columns come only from the first item's keys. Every later item must hold each of these
        ' keys, or the dictionary indexer throws KeyNotFoundException, and extra keys in later
        ' items are ignored.
        Dim columns = items.First.AllKeys.Except({"_Key"}).ToList
        rows.Add(columns)

        For Each item In items
            rows.Add(columns.Select(Function(column) New With {column, .value = item(column)}).Select(Function(a) a.value.EmptyIfNull).ToList)
        Next

        ' Each width is the longest cell in the column, header included, plus one; a header "Key"
        ' with values "a" and "abcd" gives 5.
        Dim lengths = columns.Count.Range.Select(Function(index) rows.Max(Function(row) row(index).Length) + 1).ToList()

        Dim result As New StringBuilder
        result.AppendLine(JoinTableValues(rows.First, lengths))
        ' The dash strings already have the column widths, so they are joined without padding.
        result.AppendLine(JoinTableValues(lengths.Select(Function(c)
                                                             Return New String("-"c, c)
                                                         End Function)))
        For Each row In rows.Skip(1)
            result.AppendLine(JoinTableValues(row, lengths))
        Next

        Return result.ToString

    End Function

    Private Function JoinTableValues(items As IEnumerable(Of String), Optional lengths As List(Of Integer) = Nothing) As String
        If lengths IsNot Nothing Then
            ' Each value is padded with spaces up to its column width, so "abc" in a width of 5
            ' becomes "abc  "; a value longer than its width would make the space count negative.
            items = lengths.Count.Range.
                Select(Function(i) New With {i, .value = items.ElementAt(i)}).
                Select(Function(a) a.value & New String(" "c, lengths(a.i) - a.value.Length)).ToList
        End If

        Return $"|{items.Join("|")}|"
    End Function

    <Extension()>
    Public Sub Replace(Of T)(list As IList(Of T), oldItem As T, newItem As T)
        ' The index is read before removal, and Remove deletes the same first occurrence, so
        ' newItem takes its slot. On a List(Of T), an absent oldItem gives index -1, and Insert
        ' throws ArgumentOutOfRangeException.
        Dim index = list.IndexOf(oldItem)
        list.Remove(oldItem)
        list.Insert(index, newItem)
    End Sub

    ''' <summary> Inserta nou item de forma que es mantingui la llista ordenada </summary>
    <Extension>
    Public Sub InsertOrdered(Of T1 As Class, T2 As IComparable)(items As IList(Of T1), newItem As T1, selector As Func(Of T1, T2))

        Dim compValue As T2 = selector.Invoke(newItem)
        Dim i As Integer = 0
        ' This is a linear scan to the first item whose key is not less than the new key, so the
        ' list must already be sorted ascending. An equal key stops the scan, placing the new item
        ' before existing equal items: keys [1, 3, 5] with a new 3 insert it at index 1.
        While i < items.Count AndAlso selector.Invoke(items(i)).CompareTo(compValue) < 0
            i = i + 1
        End While
        items.Insert(i, newItem)

    End Sub

End Module
