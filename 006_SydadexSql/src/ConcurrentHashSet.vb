' Provides a thread-safe set by storing each element as a key of a ConcurrentDictionary with a
' Nothing value, so only the keys carry meaning.
Imports System.Collections.Concurrent

Public Class ConcurrentHashSet(Of T)

    Private Dic As New ConcurrentDictionary(Of T, Object)

    Public Function TryAdd(key As T) As Boolean
        ' Returns False when the key is already present, leaving the set unchanged.
        Return Dic.TryAdd(key, Nothing)
    End Function

    Public Function TryRemove(key As T) As Boolean
        ' Returns False when the key is absent.
        Return Dic.TryRemove(key, Nothing)
    End Function

    Public Function ContainsKey(key As T) As Boolean
        Return Dic.ContainsKey(key)
    End Function

    Public ReadOnly Property Count As Integer
        Get
            Return Me.Dic.Count
        End Get
    End Property

    Public ReadOnly Property IsEmpty As Boolean
        Get
            Return Me.Count = 0
        End Get
    End Property

    Public ReadOnly Property Keys As ICollection(Of T)
        Get
            Return Me.Dic.Keys
        End Get
    End Property

End Class
