' Keeps one process-wide audit session, filled from device, user and assembly details when the
' type is first used, and reports it to the audit service. PostSession registers its work with
' SessionInformation under "Audit". In production it looks up the current release, copies its id
' into the session, and appends timestamp lines to the emergency-stop or expired-mark files when
' the release calls for it. It then posts the session JSON. AuditDocument follows the same
' production-only pattern for single documents.
Imports Sydadex.Sql

Public MustInherit Class Audit
    Implements IStatic

    Public Shared Property Session As AuditSession

    Public Shared ReadOnly Property SessionUri As System.Uri
        Get
            Return Uri.CombineUrl("session")
        End Get
    End Property

    Private Shared ReadOnly Uri As System.Uri = Uris.AuditService

    Public Const LastJson As String = "last.json"

    Public Const HistoryJson As String = "history.json"

    ''' <summary>
    ''' Starts PostSession on a thread-pool task and returns at once, so callers never wait on the
    ''' network calls.
    ''' </summary>
    Public Shared Sub TryPostSession()

        [Try](
        Sub()

            Task.Run(Sub() PostSession())

        End Sub)
    End Sub

    Public Shared Sub PostSession()

        SessionInformation.Add("Audit", Sub()

                                            If EntryAssembly.IsProduction Then

                                                ' A failed lookup comes back as Nothing, which skips
                                                ' the release checks below but still lets the
                                                ' session be posted.
                                                Dim releaseItem = GetAuditReleaseVersion(Session.ReleaseName, Session.ReleaseVersion)

                                                If releaseItem IsNot Nothing Then

                                                    ' Set before posting so the JSON sent below carries
                                                    ' the release id.
                                                    Session.IdRelease = releaseItem.IdRelease

                                                    If releaseItem.EmergencyStop Then

                                                        Files.EmergencyStop.AddLine(Date.Now.ToIsoFormatWithTime())

                                                    End If

                                                    If releaseItem.ExpirationDate.HasValue Then

                                                        ' A release whose expiration date is already past,
                                                        ' e.g. yesterday, leaves a timestamped line in the
                                                        ' expired-mark file.
                                                        If releaseItem.ExpirationDate.Value < Date.Now Then

                                                            Files.ExpiredMark.AddLine(Date.Now.ToIsoFormatWithTime())

                                                        End If

                                                    End If

                                                End If

                                                SessionUri.HttpPost(Session.JsonSerialize(), MimeType.Json, Nothing)

                                            End If

                                        End Sub)

    End Sub

    Public Shared Function GetAuditReleaseVersion(releaseName As String, version As String) As ReleaseItem

        Try

            ' Reads "releases/{name}/{version}" under the audit service address; any exception
            ' from the request turns into Nothing.
            Return Uri.CombineUrl($"releases/{releaseName}/{version}").HttpGet(Of ReleaseItem)(Nothing)

        Catch ex As Exception
            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' Runs once before the first use of any shared member, so Session is already filled when
    ''' PostSession or AuditDocument read it.
    ''' </summary>
    Shared Sub New()

        Session = New AuditSession With
        {
            .SessionGuid = Maths.CreateGuid(12),
            .CreationDate = Date.Now,
            .DeviceGuid = Device.DeviceGuid,
            .UserName = CurrentDomain.WindowsUserName,
            .Domain = Environment.UserDomainName,
            .MachineName = Environment.MachineName,
            .NetCoreVersion = Device.NetCoreVersion.ToString(),
            .ReleaseName = EntryAssembly.ReleaseName,
            .ReleaseVersion = EntryAssembly.AssemblyVersion.DisplayString(),
            .ApplicationName = EntryAssembly.AssemblyName,
            .ApplicationVersion = EntryAssembly.AssemblyVersion.ToString(),
            .TimeZoneIanaCode = Device.IanaCode
        }

    End Sub

    Protected Sub New()

    End Sub

    Public Shared Sub AuditDocument(document As Dashboard, documentLocation As FileLocation, [event] As String)

        ' Session is a public settable property, so it can have been set to Nothing; in that case
        ' nothing is registered.
        If Session IsNot Nothing Then

            SessionInformation.Add("Audit document", Sub()

                                                         If EntryAssembly.IsProduction Then

                                                             Dim audit As New AuditDocument(Session, document, documentLocation, [event])

                                                         End If

                                                     End Sub)

        End If

    End Sub
End Class
