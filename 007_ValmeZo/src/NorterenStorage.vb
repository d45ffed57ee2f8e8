' PUTs a JSON string to a path under Uris.NorterenStorageWorker, sending a bearer header built
' from WorkerSecret.
Imports Sydadex.Sql

Public Class NorterenStorage
    Private Shared ReadOnly WorkerSecret As String = "<worker-secret>"

    Public Shared Sub Save(storagePath As String, json As String)
        Dim url = Uris.NorterenStorageWorker.CombineUrl(storagePath)

        url.HttpPut(json, MimeType.ApplicationJson, $"Bearer {WorkerSecret}".NoTranslate)
    End Sub
End Class
