' Maps a finished job to a calendar event and exchanges such events with a REST calendar service.
' NorterenEvent2 is the JSON payload, and its second constructor fills it from a JobFinalAction.
' NorterenManager sends it through POST, PUT, GET and DELETE requests on URLs built from
' ApiNorterenUri, with the token in the query string. ApiNorterenUri is read once from
' NORTEREN_API_URL, with a built-in default when that variable is unset.
Imports ValmeZo
Imports Sydadex.Sql
Imports System.Web

Public Class NorterenEvent2

    Public Sub New()

    End Sub
    Public Sub New(finalAction As JobFinalAction, engine As EngineContext)
        Dim j = finalAction.Job
        Id = finalAction.NorterenEventId
        Calendar = j.NorterenId
        Name = j.Name
        IssueUrl = finalAction.IssueUrl?.ToString
        Name = j.Name
        Dim mainAction = j.MainAction
        ' If the main action was cancelled, the start date and status come from the job itself,
        ' otherwise from the main action.
        Dim resolucion As EngineAction = If(mainAction.Status = ActionStatus.Cancelled, j, mainAction)
        StartDate = resolucion.StartExecutionDate
        Status = resolucion.Status.ToString
        EndDate = mainAction.EndExecutionDate ' La fecha de fin del log es la última acción, que coincide con el final de la acción principal
        TimeZone = TimeZoneInfo.Local.IanaCode
        ' The event body is the job's text log rendered as HTML, matching the "html" ContentType
        ' set next.
        Content = j.TextLog(engine).LogToHtml.ToString()
        ContentType = TextContentType.HTML.ToString().ToLower()
    End Sub

    Public Property Calendar As String
    Public Property Id As String
    Public Property Name As String
    Public Property TimeZone As String
    Public Property StartDate As Date
    Public Property EndDate As Date?
    Public Property Status As String
    Public Property IssueUrl As String
    Public Property Content As String
    Public Property ContentType As String

End Class


Public MustInherit Class NorterenManager
    Implements IStatic

    Public Shared ApiNorterenUri As New Uri(If(Environment.GetEnvironmentVariable("NORTEREN_API_URL"), "https://calendar-api.example"))

    Public Shared Function CreateEvent(ev As NorterenEvent2, token As String) As NorterenEvent2
        ' Creation requires an event without Id; one that already has an Id throws
        ' NotExpectedException.
        If ev.Id IsNot Nothing Then Throw New NotExpectedException
        Dim outputUrl As Uri = CombineUrl(ApiNorterenUri, $"v1/events/{ev.Calendar}?token={token}")
        Dim result = Post(outputUrl, ev.JsonSerialize).JsonDeserializeDictionary.Deserialize(Of NorterenEvent2)
        Return result
    End Function

    Public Shared Function GetEvent(projectId As String, id As String, token As String) As NorterenEvent2
        Dim outputUrl As Uri = CombineUrl(ApiNorterenUri, $"v1/events/{projectId}/{id}?token={token}")
        Return outputUrl.DownloadString(0).JsonDeserializeDictionary.Deserialize(Of NorterenEvent2)
    End Function

    Public Shared Function UpdateEvent(ev As NorterenEvent2, token As String) As NorterenEvent2
        Dim eventId = ev.Id
        If ev.Id Is Nothing Then
            ' Without an Id the event is created first, and the Id assigned by the service is used
            ' for the read-back.
            eventId = CreateEvent(ev, token).Id
        Else
            Dim outputUrl As Uri = CombineUrl(ApiNorterenUri, $"v1/events/{ev.Calendar}/{ev.Id}?token={token}")
            Put(outputUrl, ev.JsonSerialize)
        End If
        ' Returns the copy stored by the service, read back with GetEvent, rather than ev itself.
        Return GetEvent(ev.Calendar, eventId, token)
    End Function


    Public Shared Sub DeleteEvent(ev As NorterenEvent2, token As String)
        DeleteEvent(ev.Calendar, ev.Id, token)
    End Sub

    Public Shared Sub DeleteEvent(calendar As String, eventId As String, token As String)
        Dim outputUrl As Uri = CombineUrl(ApiNorterenUri, $"v1/events/{calendar}/{eventId}?token={token}")
        outputUrl.Delete()
    End Sub

    ''' <summary>
    ''' Returns the "Message" field of the service's response to the token lookup.
    ''' </summary>
    Public Shared Function ValidateToken(token) As String
        Dim outputUrl As Uri = CombineUrl(ApiNorterenUri, $"v1/token/{token}")
        Dim strResult As String
        Try
            Dim result = outputUrl.DownloadString(0).JsonToDictionary
            strResult = result("Message")
        Catch e As SydadexWebException
            ' Service errors carry JSON in the message. A missing token becomes
            ' InvalidNorterenTokenException, and anything else, including a non-JSON message,
            ' is rethrown.
            Dim ex = e.Message.TryJsonToDictionary
            If ex IsNot Nothing AndAlso ex("Error").ToString = "TokenNotFoundException" Then Throw New InvalidNorterenTokenException(ex)
            Throw e
        End Try
        Return strResult
    End Function

End Class
