' Thread-shared cache of computed values keyed by URI. Each entry stores the time it was created,
' and once ExpirationTime is reached it is dropped and computed again.
Imports System.Collections.Concurrent
Imports Sydadex.Sql

Public Class UriContentDictionary

    Private Const ExpirationTime As Integer = 3600

    Private ReadOnly Dictionary As New ConcurrentDictionary(Of Uri, Tuple(Of Date, Object))

    Public Function GetOrAdd(Of T)(key As Uri, action As Func(Of T)) As T
        ' The action runs only when the key is absent, and its result is stamped with the current
        ' time.
        Dim item = Dictionary.GetOrAdd(key, Function() New Tuple(Of Date, Object)(Date.Now, action()))

        If item.Item1.SecondsElapsed(2) < ExpirationTime Then
            ' The value is stored as Object and converted back to T, so a URI must always be read
            ' with a compatible T.
            Return item.Item2
        Else
            Remove(key)
            ' The stale entry is gone, so this call normally recomputes and restamps the value.
            Return GetOrAdd(key, action)
        End If
    End Function

    Public Sub Remove(key As Uri)
        Dim unused As Tuple(Of Date, Object) = Nothing
        Dictionary.TryRemove(key, unused)
    End Sub

End Class
