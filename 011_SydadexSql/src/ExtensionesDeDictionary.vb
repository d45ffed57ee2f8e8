''' <summary>
''' Helpers over Dictionary, IDictionary and ConcurrentDictionary that turn lookups, inserts and
''' removals into calls that do not throw on missing or duplicate keys. Some keep the first value
''' (AddIfNotExists, TryAdd), some overwrite (AddOrUpdate, Add), and GetOrAdd creates a value
''' lazily. Lookup misses return the default of the value type, which cannot be told apart from a
''' stored default.
''' </summary>
Public Module ExtensionesDeDictionary

    <System.Runtime.CompilerServices.Extension()>
    Public Function GetIfExists(Of T1, T2)(ByVal dic As Dictionary(Of T1, T2), ByVal key As T1) As T2
        ' A null dictionary, null key or missing key all yield Nothing. For value types, that is
        ' the type's default, such as 0 or False.
        If dic Is Nothing OrElse key Is Nothing OrElse dic.ContainsKey(key) = False Then Return Nothing
        Return dic.Item(key)
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Sub AddOrUpdate(Of T1, T2)(ByVal dic As Dictionary(Of T1, T2), ByVal key As T1, ByVal value As T2)
        If dic.ContainsKey(key) Then
            dic(key) = value
        Else
            dic.Add(key, value)
        End If
    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Public Sub AddOrUpdateItem(Of T1, T2)(ByVal dic As Dictionary(Of T1, T2), ByVal key As T1, ByVal value As T2)
        If dic.ContainsKey(key) = False Then
            dic.Add(key, value)
        Else
            dic(key) = value
        End If
    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Friend Sub AddIfNotExists(ByVal dic As Dictionary, ByVal name As String, ByVal value As Object, ByVal config As Config)
        LogTime.Log($"Add ({dic.GetType.ToString}.{name})",
           Sub()
               ' CType throws InvalidCastException unless dic converts to Dictionary(Of String,
               ' Object). The insert is timed by LogTime.Log under a label built from the runtime
               ' type and the name.
               AddIfNotExists(Of Object)(CType(dic, Dictionary(Of String, Object)), name, value)
           End Sub
        )
    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Public Sub AddIfNotExists(Of T)(ByVal dic As Dictionary(Of String, T), ByVal key As String, ByVal value As T)
        ' The first value for a key is kept, and later values are silently ignored.
        If dic.ContainsKey(key) = False Then dic.Add(key, value)
    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Public Function GetOrAdd(Of T1, T2)(ByVal dic As IDictionary(Of T1, T2), ByVal key As T1, ByVal action As Func(Of T2)) As Object

        ' The factory runs only on a miss. The result is returned as Object, so callers must cast
        ' it.
        If dic.ContainsKey(key) = False Then
            Dim v As T2 = action.Invoke()
            dic.Add(key, v)
        End If
        Return dic(key)
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Sub RemoveIfExists(ByVal dic As IDictionary, ByVal key As String)
        ' This uses the non-generic Contains, which checks keys only.
        If dic.Contains(key) Then dic.Remove(key)
    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Public Sub RemoveIfExists(Of T1, T2)(ByVal dic As System.Collections.Concurrent.ConcurrentDictionary(Of T1, T2), ByVal key As T1)
        ' The removed value is discarded, and a missing key is not an error.
        dic.TryRemove(key, Nothing)
    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Public Sub AddIfNotExists(Of T1, T2)(ByVal dic As System.Collections.Concurrent.ConcurrentDictionary(Of T1, T2), ByVal key As T1, ByVal value As T2)
        ' Keeps any existing value; the return value of TryAdd is ignored.
        dic.TryAdd(key, value)
    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Public Sub Add(Of T1, T2)(ByVal dic As System.Collections.Concurrent.ConcurrentDictionary(Of T1, T2), ByVal key As T1, ByVal value As T2)
        ' Both factories return the same value, so the key ends up holding value whether it was
        ' new or not.
        dic.AddOrUpdate(key, Function() value, Function() value)
    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Public Function GetIfExists(Of T1, T2)(ByVal dic As System.Collections.Concurrent.ConcurrentDictionary(Of T1, T2), ByVal key As T1) As T2
        Dim v As T2 = Nothing
        ' On a miss v stays at its default, so the result cannot show whether the key existed.
        dic.TryGetValue(key, v)
        Return v
    End Function

End Module
