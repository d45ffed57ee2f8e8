' Plain stand-in for the Google Calendar sign-in (Google's OAuth consent is a sign-in service and is not rebuilt
' here): the access token is kept in a file of the configuration folder, the calendar service is the Google stand-in
' (stubs/Google), and a new token can't be asked for. Only the members the DorsaVel calendar panel calls.
Imports System.IO
Imports Google.Apis.Calendar.v3
Imports ValmeZo
Imports Sydadex.Sql

Public NotInheritable Class GoogleCalendar

    Private Sub New()
    End Sub

    Private Shared ReadOnly Property TokenFile As FileInfo
        Get
            Return SydadexDirectories.ConfigurationDirectory.Combine("google-calendar.token")
        End Get
    End Property

    ''' <summary>The token kept by the last sign-in; Nothing when there is none.</summary>
    Public Shared ReadOnly Property CurrentAccessToken As String
        Get
            Dim token = TokenFile
            Return If(token.Exists, System.IO.File.ReadAllText(token.FullName).Trim, Nothing)
        End Get
    End Property

    ''' <summary>When the kept token was written; Date.MinValue when there is none.</summary>
    Public Shared ReadOnly Property CurrentTokenGenerationDate As Date
        Get
            Dim token = TokenFile
            Return If(token.Exists, token.LastWriteTime, Date.MinValue)
        End Get
    End Property

    Public Shared Function CreateCalendarService() As CalendarService
        Return New CalendarService
    End Function

    ''' <summary>A new token needs Google's sign-in in a browser, which is not available here.</summary>
    Public Shared Sub CreateNewToken()
        Throw New NotSupportedException("Google sign-in is not available: the Google Calendar client is a stand-in.")
    End Sub

    Public Shared Sub DeleteCurrentToken()
        TokenFile.Delete()
    End Sub

End Class
