' Extension methods for collections and sequences: comparing, reordering, shuffling, searching,
' flattening and converting them. Several of them compare items with SydadexConvert.IsEqual or
' ExtensionesDeObject_Sql.IsEqual instead of default equality. SeededShuffle and Unshuffle form a
' pair that must be called with the same seed. The methods keep no shared state.
Imports System.Linq.Expressions
Imports System.Runtime.CompilerServices
Imports System.Text.Json.Serialization
Imports Sydadex.Sql

Public Module ExtensionesDeEnumerable
    <Extension()>
    Public Function CollectionItems(Of T)(c As ICollection) As List(Of T)
        Return c.Cast(Of Object).Select(Function(i) CType(i, T)).ToList
    End Function

    ''' <summary>
    ''' Sorts the whole sequence to take its first item, so an empty sequence yields the default of
    ''' T.
    ''' </summary>
    <Extension()>
    Public Function MaxOrDefault(Of T)(items As IEnumerable(Of T)) As T
        Return items.OrderByDescending(Function(i) i).FirstOrDefault
    End Function

    <Extension()>
    Public Function TieneLoMismo(i1 As IEnumerable, i2 As IEnumerable) As Boolean
        If i1 Is Nothing Or i2 Is Nothing Then Return False
        Dim l1 = i1.EmptyIfNull.Cast(Of Object).ToList
        Dim l2 = i2.EmptyIfNull.Cast(Of Object).ToList
        If l1.Count <> l2.Count Then Return False
        For i = 0 To l1.Count - 1
            If Not SydadexConvert.IsEqual(l1(i), l2(i)) Then Return False
        Next
        Return True
    End Function

    <Extension()>
    Public Function TieneRepetidos(Of T)(lista As List(Of T)) As Boolean
        Dim sinRepetidos As New List(Of T)
        For Each item In lista
            If sinRepetidos.Contains(item) Then Return True
            sinRepetidos.Add(item)
        Next
        Return False
    End Function

    <Extension>
    Public Sub Load(i1 As IList, i2 As IEnumerable)
        Dim l1 = i1.Cast(Of Object).ToList
        Dim l2 = i2.Cast(Of Object).ToList
        ' Iterates the snapshot l1, so removing from i1 here does not disturb the loop.
        For Each item In l1
            If Not l2.Contains(item) Then
                i1.Remove(item)
            End If
        Next
        Dim counter = 0
        For Each item In l2
            If i1.Count <= counter Then
                i1.Add(item)
            ElseIf i1(counter) IsNot item Then
                If l1.Contains(item) Then i1.Remove(item)
                i1.Insert(counter, item)
            End If
            counter += 1
        Next
    End Sub

    <Extension()>
    Public Function Contains(source As IEnumerable, value As Object) As Boolean
        If source IsNot Nothing Then
            For Each myVarible In source
                If SydadexConvert.IsEqual(myVarible, value) Then Return True
            Next
        End If
        Return False
    End Function

    <Extension()>
    Public Function TakeWhileFromEnd(Of TSource)(source As IEnumerable(Of TSource), predicate As System.Func(Of TSource, Boolean)) As IEnumerable(Of TSource)
        Return source.Reverse.TakeWhile(predicate)
    End Function

    ' Barajar
    <Extension()>
    Public Function Shuffle(Of T)(ByVal list As List(Of T)) As List(Of T)
        Dim count As Integer = list.Count
        While (count > 1)
            count -= 1
            Dim i As Integer = Random.NextInteger(count + 1)
            Dim value As T = list(i)
            list(i) = list(count)
            list(count) = value
        End While
        Return list
    End Function

    <Extension()>
    Public Function SeededShuffle(Of T)(list As List(Of T), Optional seed As Integer = 12345) As List(Of T)
        Dim count As Integer = list.Count
        Dim r As New System.Random(seed)
        While (count > 1)
            count -= 1
            Dim i As Integer = r.Next(count + 1)
            Dim value As T = list(i)
            list(i) = list(count)
            list(count) = value
        End While
        Return list
    End Function

    <Extension()>
    Public Function Unshuffle(Of T)(list As List(Of T), Optional seed As Integer = 12345) As List(Of T)
        ' Shuffles a list of indices with the same seed. When Range gives each index 0 to Count-1
        ' once, value k lands where item k of the original went, so position k of the result is
        ' filled from that place in list.
        Dim secuencia = SeededShuffle(seed:=seed, list:=Range(list.Count, 0).ToList)
        Dim resultado As New List(Of T)
        While resultado.Count <> list.Count
            Dim i = secuencia.IndexOf(resultado.Count)
            resultado.Add(list.ElementAt(i))
        End While
        Return resultado
    End Function

    <Extension()>
    Public Function IndexOf(Of T As Class)(ByVal items As IEnumerable(Of T), ByVal item As T) As Integer
        Dim i As Integer = 0
        For Each obj In items
            If ExtensionesDeObject_Sql.IsEqual(CType(item, Object), CType(obj, Object)) Then Return i
            i += 1
        Next
        Return -1
    End Function

    <Extension()>
    Public Function LastNotNull(items As IEnumerable) As Object
        Dim result As Object = Nothing
        For Each item In items
            If Not item Is Nothing Then
                result = item
            End If
        Next
        Return result
    End Function

    <Extension()>
    Public Sub ForEach(Of TSource)(items As IEnumerable(Of TSource), action As Action(Of TSource))
        ' Takes a ToList snapshot first, so the action may change the source collection while the
        ' loop runs.
        For Each item In items.ToList
            action.Invoke(item)
        Next
    End Sub

    <Extension()>
    Public Function FirstNotNull(Of T)(items As IEnumerable(Of T)) As T
        Return Sydadex.Sql.ExtensionesDeEnumerable.FirstNotNull(Of T)(CType(items, IEnumerable))
    End Function

    <Extension()>
    Public Function ToExpressionDictionary(list As IEnumerable(Of ISqlVariable)) As ExpressionDictionary
        Dim result As New ExpressionDictionary
        For Each i In list
            result.Add(i.Name, i.Expression)
        Next
        Return result
    End Function

    <Extension()>
    Public Function Union(Of T)(enumerableOfEnumerable As IEnumerable(Of IEnumerable(Of T))) As IEnumerable(Of T)
        Dim cleanarray = enumerableOfEnumerable.SkipNulls
        Return cleanarray.SelectMany(Function(a) a).SkipNulls
    End Function

    <Extension()>
    Public Function ToAccessiblePath(paths As IEnumerable(Of String), Optional onlyTop As Boolean = False) As AccessiblePath
        Dim ap As New AccessiblePath With {.Path = String.Empty, .IsAllowed = True, .Items = {}}
        Dim blackList = paths.Where(Function(p) Not p.EndsWith("/") And Not p.EndsWith("\")).Select(Function(p) p.ToWebSlashes).ToList
        For Each path In paths
            Dim parts = path.PathPartsNotNull
            ' A leading slash gives an empty first part, which is dropped here.
            If parts.FirstOrDefault.IsNullOrEmpty Then parts = parts.Skip(1)
            If onlyTop Then
                If parts.Count = 1 Then
                    ap.AddSubParts(parts, blackList)
                ElseIf parts.Count > 1 Then
                    ap.AddSubParts({parts.First}, {})
                End If
            Else
                ap.AddSubParts(parts, blackList)
            End If
        Next
        Return ap
    End Function

    <Extension()>
    Public Function ToList(Of T)(enumerable As IEnumerable) As List(Of T)
        ' Each item goes through CType, so an item that does not convert to T throws.
        Return enumerable.Cast(Of Object).Select(Function(item) CType(item, T)).ToList
    End Function

    <Extension()>
    Public Sub AddRange(list As IList, enumerable As IEnumerable)
        For Each item In enumerable
            list.Add(item)
        Next
    End Sub

    <Extension()>
    Public Function SingleIfOnlyOne(Of T)(enumeration As IEnumerable(Of T)) As T
        ' Reads at most two items. It returns the item only when there is exactly one, else the
        ' default of T.
        Dim l = enumeration.Take(2).Select(Function(i) i).ToList
        If l.Count = 1 Then
            Return l.Single
        End If
        Return Nothing
    End Function

    <Extension()>
    Public Function FindIndex(Of T)(enumeration As IEnumerable(Of T), predicate As Predicate(Of T)) As Integer
        Dim result As Integer = 0
        For Each item In enumeration
            If predicate.Invoke(item) Then
                Return result
            End If
            result += 1
        Next
        Return -1
    End Function

    <Extension()>
    Public Function SelectMany(Of T)(enumeration As IEnumerable(Of IEnumerable(Of T))) As IEnumerable(Of T)
        Return enumeration.SelectMany(Function(items) items)
    End Function

    <Extension()>
    Public Function Backwards(Of T)(enumeration As IEnumerable(Of T)) As IEnumerable(Of T)
        ' Reverses a copied list, so the source is not changed.
        Dim l = enumeration.ToList
        l.Reverse()
        Return l
    End Function

    <Extension()>
    Public Function NextAvaliableName(Of T)(collection As IEnumerable(Of T), selector As Func(Of T, String), referencia As String) As String
        Return collection.NextAvaliableName(selector, referencia, referencia & " ({0})")
    End Function

    <Extension()>
    Public Function NextAvaliableName(Of T)(collection As IEnumerable(Of T), selector As Func(Of T, String), referencia As String, pattern As String) As String
        Dim names = collection.Select(selector).ToList
        ' List(Of String).Contains compares names by exact, case-sensitive text.
        If Not names.Contains(referencia) Then
            Return referencia
        Else
            Dim func As Func(Of Integer, String) = Function(i) String.Format(pattern, i)
            Dim counter As Integer = 1
            While names.Contains(func(counter))
                counter += 1
            End While
            Return func(counter)
        End If
    End Function

    <Extension()>
    Public Function GetFirstNotNull(Of T)(source As IEnumerable(Of Func(Of T))) As T
        For Each getter In source.EmptyIfNull
            If getter IsNot Nothing Then
                Dim result = getter.Invoke
                If result IsNot Nothing Then Return result
            End If
        Next
        Return Nothing
    End Function

    <Extension()>
    Public Function CastAsList(Of T)(items As IEnumerable(Of T)) As List(Of T)
        ' This is a cast, not a copy: the result is the same list object. It throws if items is
        ' not a List(Of T).
        Return CType(items, List(Of T))
    End Function

    <Extension()>
    Public Function Coalesce(Of T)(items As IEnumerable(Of Func(Of T))) As T
        ' Returns the first non-Nothing result from the functions, or the default of T.
        Return items.Select(Function(fn) fn.Invoke).SkipNulls.FirstOrDefault
    End Function

    <Extension()>
    Public Function IfIsNullOrEmpty(Of T)(items As IEnumerable(Of T), defaultList As IEnumerable(Of T)) As IEnumerable(Of T)
        If items.IsNullOrEmpty Then
            Return defaultList
        Else
            Return items
        End If
    End Function

    <Extension()>
    Public Function Reversed(Of T)(items As IEnumerable(Of T)) As IEnumerable(Of T)
        Return items.Reverse
    End Function


    <Extension()>
    Public Function ToSingleCellDataTable(Of T)(item As T, Optional columnName As String = Nothing) As DataTable
        ' Wraps the item in a one-element array to build a one-row table. Single throws unless
        ' that table has exactly one column.
        Dim a As DataTable = {item}.ToSingleRowDataTable
        If columnName IsNot Nothing Then
            a.DataColumns.Single.ColumnName = columnName
        End If
        Return a
    End Function

    <Extension()>
    Public Function InsertAt(Of T As Class)(items As IEnumerable(Of T), newItem As T, positionItem As T) As IEnumerable(Of T)
        ' The new item goes right after positionItem. If positionItem is not found, the index is
        ' -1, Take(0) is empty, and the new item goes first: {A,B} with X at missing Z gives
        ' {X,A,B}.
        Dim index = items.IndexOf(positionItem)
        Return items.Take(index + 1).ConcatOne(newItem).Concat(items.Skip(index + 1)).ToList
    End Function

    <Extension()>
    Public Iterator Function AllRecursive(Of T)(lista As IEnumerable(Of T), childFunction As Func(Of T, IEnumerable(Of T))) As IEnumerable(Of T)
        Dim listaNueva As List(Of T)
        For Each i In lista.EmptyIfNull
            Yield i
            ' Calls childFunction through DynamicInvoke, and its result is read as a non-generic
            ' IEnumerable and cast back to T.
            Dim cf = CType(childFunction.DynamicInvoke(i), IEnumerable)
            If cf IsNot Nothing Then
                listaNueva = New List(Of T)(cf.Cast(Of T))
                For Each j In AllRecursive(listaNueva, childFunction)
                    Yield j
                Next
            End If
        Next
    End Function

    <Extension()>
    Public Iterator Function Distinct(Of TSource, TResult)(source As IEnumerable(Of TSource), selector As Func(Of TSource, TResult)) As IEnumerable(Of TSource)
        Dim lista = New List(Of TResult)
        For Each v In source
            Dim myV = selector(v)
            If lista.Contains(myV) = False Then
                lista.Add(myV)
                Yield v
            End If
        Next
    End Function

End Module
