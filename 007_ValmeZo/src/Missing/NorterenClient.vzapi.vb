Imports Sydadex.Sql

Partial Public Class NorterenClient

    ''' <summary>
    ''' Saves a job's event in its calendar (Calendar: the project key): created when it has no Id yet, else
    ''' updated under that Id (JobFinalAction keeps the Id the first save returned). The token is the one this
    ''' client was built with.
    ''' </summary>
    Public Function UpsertEvent(ev As API.Norteren.[Event], token As String) As API.Norteren.[Event]
        If ev.Id.IsNullOrEmpty Then Return CreateEvent(ev.Calendar, ev)
        Return UpdateEvent(ev.Calendar, ev.Id, ev)
    End Function

End Class
