' Each instance method builds a NorterenClient from the caller's token and forwards to one
' controller call on it, returning the client's result unchanged. The shared methods handle log
' files. CommitLog wraps an existing file as a LogYamlFile and hands it to the operating-system
' layer for the given project. The TryCommitSydadexAudit overloads turn a file or a LogYamlFile
' into text and post it as YAML to the audit service, on a best-effort basis.
Imports Sydadex
Imports Sydadex.API.Norteren
Imports Sydadex.Sql

''' <summary>
''' Wraps the calendar service and forwards audit logs. Each call builds a new NorterenClient
''' from the given token, so no client or token is kept between calls.
''' </summary>
Public Class Norteren


	Public Function CreateEvent(projectId As String, ev As API.Norteren.[Event], token As String) As API.Norteren.[Event]
		Dim client As New NorterenClient(token)
		Return client.CreateEvent(projectId, ev)
	End Function

	Public Function UpsertEvent(ev As [Event], token As String) As API.Norteren.[Event]
		Dim client As New NorterenClient(token)
		' Unlike the other wrappers, the token is passed to the client call as well as to its
		' constructor.
		Return client.UpsertEvent(ev, token)
	End Function

	Public Function GetPageInfoProjectFromId(token As String, projectId As String) As API.Norteren.ProjectInfo
		Dim client As New NorterenClient(token)
		Return client.GetPageInfoProjectFromId(projectId)
	End Function

	Public Function GetPageInfoProject(token As String, username As String, shortName As String) As API.Norteren.ProjectInfo
		Dim client As New NorterenClient(token)
		Return client.GetPageInfoProject(username, shortName)
	End Function

	Public Function ValidateToken(token As String) As String
		Dim client As New NorterenClient(token)
		' The null-conditional yields Nothing instead of throwing when the client returns no
		' message.
		Return client.ValidateToken(token)?.Message
	End Function

	Public Function DeleteEvent(token As String, ev As [Event]) As JsonMessage
		Dim client As New NorterenClient(token)
		' The event's Calendar value is used as the project id in the delete path.
		Return client.DeleteEvent(ev.Calendar, ev.Id)
	End Function

	Public Function ReadEvent(token As String, projectId As String, eventId As String) As API.Norteren.[Event]
		Dim client As New NorterenClient(token)
		Return client.ReadEvent(projectId, eventId)
	End Function

	Public Shared Sub CommitLog(file As IO.FileInfo, project As ProjectConfig)
		' A missing file is not an error; the call simply does nothing.
		If Not file.ExistsNow Then Return

		Dim x As New LogYamlFile(file)
		Statics.OperatingSystem.CommitLog(project, x)
	End Sub

	Public Shared Sub TryCommitSydadexAudit(file As IO.FileInfo)
		TryCommitSydadexAudit(file.ReadAllText)
	End Sub

	Public Shared Sub TryCommitSydadexAudit(file As LogYamlFile)
		TryCommitSydadexAudit(file.ToString)
	End Sub

	Private Shared Sub TryCommitSydadexAudit(file As String)
		Try
			' Under testing nothing is posted, so tests never reach the audit service.
			If CurrentDomain.IsTesting Then Return

			' Any failure here, including a failed post, is caught and dropped, so callers never
			' see an exception from auditing.
			Call Uris.LogAuditService.HttpPost(file, MimeType.Yaml, Nothing)
		Catch ex As Exception

		End Try
	End Sub
End Class
