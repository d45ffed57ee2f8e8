' Caches values computed from keys, either in one shared map or in separate maps per Type, so
' equal keys under different types stay apart.
Imports System.Collections.Concurrent

Public Class ConcurrentDic(Of T1, T2)

    Private CombinedDictionary As New ConcurrentDictionary(Of Type, ConcurrentDictionary(Of T1, T2))
    Private SingleDictionary As New ConcurrentDictionary(Of T1, T2)

    Function GetOrAdd(Of T)(obj As T1, action As Func(Of T1, T2)) As T2
        Return GetOrAdd(GetType(T), obj, action)
    End Function

    Function GetOrAdd(type As Type, obj As T1, action As Func(Of T1, T2)) As T2
        ' The inner map for a type is created on its first request and reused afterwards.
        Return CombinedDictionary.GetOrAdd(type, Function() New ConcurrentDictionary(Of T1, T2)).GetOrAdd(obj, action)
    End Function

    Function GetOrAdd(obj As T1, action As Func(Of T1, T2)) As T2
        Return SingleDictionary.GetOrAdd(obj, action)
    End Function

End Class
