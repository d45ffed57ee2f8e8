' Forwards objects and text to one shared IAmazonCalendarQueue created once from the current
' domain. At session start it enqueues the current session, then attempts an asynchronous upload
' of saved exception files. Each file is sent once, stamped with an Uploaded header, and deleted
' once that stamp is more than seven days old.
Imports Sydadex.Sql

<Obsolete("ESto es obsoleto y se tiene que eliminar")>
Public MustInherit Class CalendarQueue
    Implements IStatic
    Private Shared ReadOnly Queue As IAmazonCalendarQueue = CurrentDomain.CreateConcreteType(Of IAmazonCalendarQueue)()

    Public Shared Sub OnSessionStart()
        TryEnqueue(SessionEntity.Current)
        TryUploadExceptions()
    End Sub

    Public Shared Sub TryEnqueue(Of T)(obj As T)
        ' The Try methods use ?. and do nothing when no queue was created; JsonEnqueue and
        ' EnsureEnqueue call the queue directly, so they need it to exist.
        Queue?.TryEnqueue(obj)
    End Sub
    Public Shared Sub JsonEnqueue(obj As Object)
        Queue.JsonEnqueue(obj)
    End Sub

    Public Shared Sub EnsureEnqueue(txt As String)
        Queue.EnsureEnqueue(txt)
    End Sub
    Public Shared Sub TryJsonEnqueue(Of T)(obj As T)
        Queue?.TryJsonEnqueue(obj)
    End Sub

    Public Shared Sub TryUploadExceptions()
        AsyncTry(AddressOf UploadExceptions)
    End Sub

    Private Shared Sub UploadExceptions()
        Dim uploadedProp = "Uploaded"
        Const uploadLimitDays = 7
        Dim dir = SydadexDirectories.ExceptionsDirectory

        ' Uploads run only in production, with an existing exceptions directory and a created
        ' queue.
        If Not (dir.Exists And EntryAssembly.IsProduction And Queue IsNot Nothing) Then
            Exit Sub
        End If

        Dim items = dir.GetFiles.ToList
        For Each file As IO.FileInfo In items
            Dim lastTry = file.ReadHeaderProperty(Of Date?)(uploadedProp)
            If Not lastTry.HasValue Then
                Queue.EnsureEnqueue(file.ReadAllText)
                file.WriteHeaderProperty(uploadedProp, Date.Now)
            ElseIf lastTry.Value.DaysAgo > uploadLimitDays Then
                file.Delete()
            End If
        Next

        ' Removes the directory once every file in it has been deleted.
        If dir.IsEmptyDirectory Then dir.DeleteIfExists
    End Sub

End Class
