' Builds one shared audit snapshot of the device, user, release and time zone when the class is
' first used, and posts it to the audit service. PostSession looks up the release's numeric id
' first and then posts the snapshot as JSON, but only in production builds. Both steps run inside
' SessionInformation.Add under the "Audit" label. TryPostSession moves this work onto the thread
' pool.
Imports System.Threading.Tasks
Imports ValmeZo
Imports Sydadex.Sql

Public MustInherit Class Audit
    Implements IStatic

    Private Shared _Session As AuditSession
    Public Shared Property Session As AuditSession
        Get
            Return _Session
        End Get
        Set(ByVal value As AuditSession)
            _Session = value
        End Set
    End Property

    Public Shared ReadOnly Property SessionUri As Uri
        Get
            Return Uris.AuditService.CombineUrl("session")
        End Get
    End Property

    ''' <summary>
    ''' Runs once, before any other member touches Session, so every post sends the values captured
    ''' at first use.
    ''' </summary>
    Shared Sub New()
        Session = New AuditSession With {
            .SessionGuid = Maths.CreateGuid(12).Guid,
            .CreationDate = Date.Now,
            .DeviceGuid = Device.DeviceGuid,
            .UserName = CurrentDomain.WindowsUserName,
            .Domain = Environment.UserDomainName,
            .MachineName = Environment.MachineName,
            .NetCoreVersion = Device.NetCoreVersion.ToString,
            .ReleaseName = CommonResources.UpdateInfo.ReleaseName,
            .ReleaseVersion = EntryAssembly.AssemblyVersion.DisplayString,
            .ApplicationName = EntryAssembly.AssemblyName,
            .ApplicationVersion = EntryAssembly.AssemblyVersion.ToString,
            .TimeZoneIanaCode = TimeZoneInfo.Local.IanaCode()
        }
    End Sub

    Public Shared Sub TryPostSession()
        ' The lambda only queues the task, so failures inside PostSession surface on the task, not
        ' in this [Try].
        [Try](Sub() Task.Run(AddressOf PostSession))
    End Sub

    Public Shared Sub PostSession()
        SessionInformation.Add("Audit",
            Sub()
                If EntryAssembly.IsProduction Then
                    ' A failed or missing lookup yields Nothing, so IdRelease is sent as Nothing
                    ' rather than aborting the post.
                    Dim version = GetAuditReleaseVersion(Session.ReleaseName, Session.ReleaseVersion)
                    Session.IdRelease = version?.IdRelease
                    SessionUri.Post(JsonSerialize(Session))
                End If
            End Sub)
    End Sub

    Public Shared Function GetAuditReleaseVersion(releaseName As String, version As Version) As AuditReleaseVersion
        Return GetAuditReleaseVersion(releaseName, version.DisplayString)
    End Function

    Public Shared Function GetAuditReleaseVersion(releaseName As String, version As String) As AuditReleaseVersion
        ' Every exception, including network and JSON errors, becomes a Nothing result.
        Try
            Return Uris.AuditService.CombineUrl($"releases/{releaseName}/{version}").DownloadJson(Of AuditReleaseVersion)()
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

End Class
