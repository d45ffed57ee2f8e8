' Holds authorization lists in a thread-safe dictionary keyed by string and empties it as a whole
' once it is read more than 10 minutes after the last clear.
Imports System.Collections.Concurrent
Imports Sydadex.Sql

Public MustInherit Class AuthorizationsCache
    Implements IStatic

    Private Const AuthorizationCacheMinutesDuration = 10

    Private Shared _Dictionary As New ConcurrentDictionary(Of String, List(Of IAuthorization))

    Private Shared LastCacheDateTime As Date = Date.Now

    Public Shared ReadOnly Property Dictionary As ConcurrentDictionary(Of String, List(Of IAuthorization))
        Get

            ' Expiry counts from the last clear, not from when entries were added: cleared at
            ' minute 0, the first read after minute 10 empties everything.
            If LastCacheDateTime.AddMinutes(AuthorizationCacheMinutesDuration) < Date.Now Then

                CleanCache()

            End If

            Return _Dictionary

        End Get

    End Property

    Public Shared Sub CleanCache()

        LastCacheDateTime = Date.Now

        _Dictionary.Clear()

    End Sub

    Protected Sub New()

    End Sub
End Class
