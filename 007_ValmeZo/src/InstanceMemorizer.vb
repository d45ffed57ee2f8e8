' Caches a factory's result under the calling member's name, once for the whole closed type T or
' once per instance of T, so a property computes its value on first read and then reuses it.
Imports System.Collections.Concurrent
Public MustInherit Class InstanceMemorizer(Of T)
    Implements Sydadex.Sql.IStatic

    ''' <summary>
    ''' Shared fields of a generic class exist once per type argument, so each T has its own pair of
    ''' dictionaries.
    ''' </summary>
    Private Shared SharedDic As New ConcurrentDictionary(Of String, Object)
    Private Shared DicInstances As New ConcurrentDictionary(Of T, ConcurrentDictionary(Of String, Object))

    ''' <summary>
    ''' CallerMemberName fills name with the calling property or method, giving each caller its own
    ''' slot.
    ''' </summary>
    Public Shared Function GetOnce(action As Func(Of Object), <Runtime.CompilerServices.CallerMemberName> Optional name As String = Nothing) As Object
        Return GetOnce(Nothing, action, name)
    End Function

    Public Shared Function GetOnce(instance As T, action As Func(Of Object), <Runtime.CompilerServices.CallerMemberName> Optional name As String = Nothing) As Object
        Dim dic = If(instance Is Nothing, SharedDic,
                     DicInstances.GetOrAdd(instance, Function() New ConcurrentDictionary(Of String, Object)()))
        ' Under concurrent first calls GetOrAdd may run action more than once, but it stores only
        ' one result and every caller gets that result.
        Dim res = dic.GetOrAdd(name, Function(propName) action())
        Return res
    End Function

    Public Shared Function TryGetOnce(instance As T, action As Func(Of Object), <Runtime.CompilerServices.CallerMemberName> Optional name As String = Nothing) As Object
        ' If action throws, nothing is stored and this call returns Nothing, so the next call runs
        ' action again.
        Return [Try](Function() GetOnce(instance, action, name), Nothing)
    End Function

End Class
