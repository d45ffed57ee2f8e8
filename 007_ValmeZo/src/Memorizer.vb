''' <summary>
''' Caches one value per seed string: a changed feed clears the cache, and the factory is called
''' when nothing is stored under the single fixed key.
''' </summary>
Public Class Memorizer(Of T)
    Private Semilla As String
    Private ReadOnly Dic As New Concurrent.ConcurrentDictionary(Of Boolean, T)

    Public Function GetOrAdd(feed As String, valueFactory As Func(Of T)) As T
        If feed <> Semilla Then
            Forget()
            Semilla = feed
        End If
        Return GetOrAdd(valueFactory)
    End Function

    Public Function GetOrAdd(valueFactory As Func(Of T)) As T
        Return Dic.GetOrAdd(True, Function(k) valueFactory())
    End Function

    Public Sub Forget()
        Dic.Clear()
    End Sub
End Class
