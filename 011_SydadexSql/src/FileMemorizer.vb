''' <summary>
''' Obtiene los ficheros de una colleción de ficheros y carga su lectura solo cuando se modifica su contenido
''' </summary>
Public Class FileMemorizer(Of T)
    Implements IEnumerable(Of T)

    ''' <summary>
    ''' Invoked afresh on every enumeration, so the set of files can change between passes.
    ''' </summary>
    Public Property ObtenedorDeFiles As Func(Of IEnumerable(Of IO.FileInfo))
    Public Property Constructor As Func(Of IO.FileInfo, T)

    ''' <summary>
    ''' Per-instance cache keyed by full path; entries are never removed, so files that drop out of
    ''' the list keep their slot.
    ''' </summary>
    Dim Dic As New Sql.StringDictionary(Of FileValuePair(Of T))

    ''' <summary>
    ''' Reuses the cached value while IsValid holds and otherwise calls Constructor again. A change
    ''' to the file's text, or its disappearance, forces a rebuild on the next request.
    ''' </summary>
    Private Function GetFileValuePair(file As IO.FileInfo) As FileValuePair(Of T)
        Dim fullName = file.FullName
        If Not Dic.ContainsKey(fullName) Then
            Dic.Add(fullName, New FileValuePair(Of T)(file))
        End If
        GetFileValuePair = Dic(fullName)
        If Not GetFileValuePair.IsValid Then
            Dim _Value As T = Nothing
            Try
                _Value = Constructor(file)
            Catch ex As Exception
                ' With Silenciar on, which is the default, a failed read stores Nothing. That
                ' still marks the pair valid, so the file is not retried until its text changes,
                ' and Pairs skips it.
                If Not Silenciar Then Throw New Sql.SydadexException($"Error de lectura '{file.FullName}'", ex)
            End Try
            GetFileValuePair.Value = _Value
        End If
    End Function

    Public Function Item(file As IO.FileInfo) As T
        Return GetFileValuePair(file).Value
    End Function

    Property Silenciar As Boolean = True

    Public Iterator Function Pairs() As IEnumerable(Of FileValuePair(Of T))
        For Each file In Files()
            Dim pair = GetFileValuePair(file)
            ' Files whose value is Nothing, including silenced read failures, are left out of
            ' enumeration.
            If pair.Value Is Nothing Then Continue For
            Yield pair
        Next
    End Function

    Public Function Items() As IEnumerable(Of T)
        Return Pairs.Select(Function(p) p.Value)
    End Function

    Public Function Files() As IEnumerable(Of IO.FileInfo)
        Return ObtenedorDeFiles.Invoke()
    End Function

    Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of T) Implements System.Collections.Generic.IEnumerable(Of T).GetEnumerator
        Return Items.GetEnumerator
    End Function

    Private Function IEnumerable_GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return Items.GetEnumerator
    End Function
    ''' <summary>
    ''' Shared by all instances with the same T, kept apart from each instance's Dic, and guarded by
    ''' SyncLock.
    ''' </summary>
    Private Shared ReadOnly Memorized As New Sql.StringDictionary(Of FileValuePair(Of T))

    ''' <summary>
    ''' The value action gives for the file, kept until the file's text changes: action runs again
    ''' only then.
    ''' </summary>
    Public Shared Function GetOrAdd(file As IO.FileInfo, action As Func(Of T)) As T
        SyncLock Memorized
            If Not Memorized.ContainsKey(file.FullName) Then Memorized.Add(file.FullName, New FileValuePair(Of T)(file))
            Dim pair = Memorized(file.FullName)
            ' If action throws, the pair stays without a value, so the next call runs action
            ' again.
            If Not pair.IsValid Then pair.Value = action()
            Return pair.Value
        End SyncLock
    End Function

End Class
