' Holds the log row for one HTTP request. The constructor captures the host, path, remote IP and
' start time. SaveResponse later stamps the end time, the user and the status code, then writes
' the row through a new LogDatabase.
Imports ValmeZo
Imports Sydadex.Sql
Imports Microsoft.AspNetCore.Http

Public Class RequestEntity
    Inherits Entity
    Implements IRequestEntity

    Public Sub New()
    End Sub

    Public Sub New(context As HttpContext)
        Dim req = context.Request
        req.GetNormalizedQueryStringForLog()
        StartTime = DateTime.Now
        Host = req.Host.ToString
        Path = req.Path.ToString
        RemoteIP = context.Connection.RemoteIpAddress.ToString
    End Sub

    Public Sub SaveResponse(dataSource As IDataSource, context As HttpContext)
        EndTime = DateTime.Now
        ' Without an authenticated user, AuthenticationMode and Username stay Nothing.
        Dim user = context.Get(Of AuthenticatedUser)
        AuthenticationMode = user?.Mode.ToString
        Username = user?.Username
        StatusCode = context.Response.StatusCode
        Dim db As New LogDatabase(dataSource)
        db.AddEntity(Me)
        db.AcceptChanges()
    End Sub

    Property IdRequest As Long Implements IRequestEntity.IdRequest
    Property Host As String Implements IRequestEntity.Host
    Property Path As String Implements IRequestEntity.Path
    Public Property StartTime As Date Implements IRequestEntity.StartTime

    Private _EndTime As Date
    Public Property EndTime As Date Implements IRequestEntity.EndTime
        Get
            Return _EndTime
        End Get
        Set(value As Date)
            _EndTime = value
            ' StartTime must already be set: a start of 10:00:00.000 and an end of 10:00:01.250
            ' give 1250. CInt throws past Int32.MaxValue milliseconds, about 24.8 days.
            MsDuration = CInt(value.Subtract(StartTime).TotalMilliseconds)
        End Set
    End Property

    Property MsDuration As Integer Implements IRequestEntity.MsDuration
    Property AuthenticationMode As String Implements IRequestEntity.AuthenticationMode
    Property Username As String Implements IRequestEntity.Username
    Property StatusCode As Integer Implements IRequestEntity.StatusCode
    Property RemoteIP As String Implements IRequestEntity.RemoteIP
End Class
