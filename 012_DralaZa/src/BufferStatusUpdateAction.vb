' Sends one status update to a single profile by posting form fields to the create endpoint. In
' test mode the fields are built and the linked URLs are requested, but nothing is posted.
Imports Crono
Imports ValmeZo
Imports ValmeZo.ExtensionesDeUri
Imports Sydadex.Sql

Public Class BufferStatusUpdateAction
    Inherits EngineAction

    Public Property Buffer As BufferAction
    Public Property Profile As BufferProfile
    Public Property StatusUpdate As BufferStatusUpdate

    Public Sub New(buffer As BufferAction, profile As BufferProfile, status As BufferStatusUpdate)
        Me.Buffer = buffer
        Me.Profile = profile
        Me.StatusUpdate = status
    End Sub

    Public Overrides Sub Invoke(engine As EngineContext)

        ' Link and photo are requested before the post and the results discarded; this also
        ' happens in test mode.
        If StatusUpdate.Link IsNot Nothing Then StatusUpdate.Link.DownloadString(0)
        If StatusUpdate.Photo IsNot Nothing Then StatusUpdate.Photo.DownloadBytes()

        Dim uri = Buffer.GetServiceUri("1/updates/create.json", Me.Logger)

        Dim parameters As New Specialized.NameValueCollection

        If StatusUpdate.Text IsNot Nothing Then parameters.Add("text", StatusUpdate.Text)
        ' Only index 0 is sent, so each post targets exactly this profile.
        parameters.Add("profile_ids[0]", Profile.Id)

        If StatusUpdate.Photo IsNot Nothing Then
            ' LinkedIn profiles take the image under media[picture]; every other service gets
            ' media[photo].
            If Profile.IsLinkedIn Then
                parameters.Add("media[picture]", StatusUpdate.Photo.ToString)
            Else
                parameters.Add("media[photo]", StatusUpdate.Photo.ToString)
            End If
        End If
        If StatusUpdate.Link IsNot Nothing Then parameters.Add("media[link]", StatusUpdate.Link.ToString)

        If Buffer.Test Then
            Me.Logger.WriteLine(Language.Literals.DuringTestsNotPublished)
            Exit Sub
        End If

        uri.Post(parameters)
        Me.Logger.WriteLine(Language.Literals.EnquecuedTheStatusUpdate)

    End Sub

End Class
