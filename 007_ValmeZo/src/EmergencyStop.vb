' Reacts to marker files on disk. When the emergency-stop file exists, Check logs it and runs
' ForceUpdate through SessionInformation, then sends the collected log. ForceUpdate downloads and
' unzips the newest release only when UpdatableReleaseItem accepts it. When the expiration mark
' exists and no newer release qualifies, another installed application directory without that mark
' is started and this process exits. WriteLog feeds every message to the shared emergency log and
' single-line ones to the session information.
Imports Sydadex.Sql
Imports Sydadex.Licence

Public MustInherit Class EmergencyStop
    Implements IStatic

    Private Shared _EmergencyLog As VerySimpleLog

    Private Shared ReadOnly Property EmergencyLog As VerySimpleLog
        Get
            ' Created on first use and then reused, so every message from one check lands in the
            ' same log that Send later dispatches.
            If _EmergencyLog Is Nothing Then _EmergencyLog = New VerySimpleLog
            Return _EmergencyLog
        End Get
    End Property
    Public Shared Sub Check()

        If Files.EmergencyStop.Exists Then
            WriteLog($"Se ha encontrado: {Files.EmergencyStop.FullName}".NoTranslate)
            TryForceUpdate()
            EmergencyLog.Send("Emergency Stop")
        End If

    End Sub
    Private Shared Sub TryForceUpdate()
        Try
            ' Exceptions from the update are caught here, so Finally still logs the runtime info
            ' and Check still sends the log.
            SessionInformation.Add("Emergency Stop", Sub() ForceUpdate())
        Catch ex As Exception
            WriteLog("")
            WriteLog("EXCEPTION".Underlined)
            WriteLog(ex.FullMessage)
        Finally
            WriteLog("")
            WriteLog("INFO".Underlined)
            WriteLog(RuntimeInfo)
        End Try
    End Sub
    ''' <summary>
    ''' Yields a release only when one is found, SquirrelRoot is known, the running version is the
    ''' newest installed one and the release version is strictly greater. Every other branch logs
    ''' its reason and yields Nothing.
    ''' </summary>
    Private Shared ReadOnly Property UpdatableReleaseItem As ReleaseItem
        Get
            Dim r = AutomaticUpdates.TryGetLastReleaseItem(Nothing)

            If r Is Nothing Then
                WriteLog("No se ha encontrado la actualización.")
            Else
                WriteLog($"Se ha encontrado una actualización ({r.Version}).".NoTranslate)

                If SydadexDirectories.SquirrelRoot Is Nothing Then
                    WriteLog("No se ha encontrado SquirrelRoot.")
                ElseIf EntryAssembly.CurrentVersionIsLastVersionInstalled = False Then
                    WriteLog("No se está ejecutando la versión instalada más reciente.")
                ElseIf r.Version.TryToVersion.IsGreaterThan(EntryAssembly.CurrentVersion) Then
                    Return r
                Else
                    WriteLog("La actualización encontrada es anterior o igual a la actual.")
                End If
            End If

            Return Nothing
        End Get
    End Property
    Public Shared Sub ForceUpdate()
        WriteLog("Se inicia la actualización forzosa.")
        Dim reliseItem = UpdatableReleaseItem
        If reliseItem IsNot Nothing Then
            WriteLog("Se inicia la descarga y descomprensión de la actualización.")
            Dim downloaded = AutomaticUpdates.DownloadNugetToTempDirectory(reliseItem, Nothing)
            WriteLog($"Se ha descargado '{downloaded?.FullName}'".NoTranslate)
            Dim unzipedfolder = AutomaticUpdates.UnzipNuget(downloaded, reliseItem, Nothing)
            WriteLog($"Se de descomprimido en '{unzipedfolder.FullName}'".NoTranslate)
        End If
        WriteLog("Ha finalizado la actualización forzosa.")
    End Sub
    Private Shared ReadOnly Property RuntimeInfo As String
        Get
            Try
                Return Global.ValmeZo.RuntimeInfo.Info()
            Catch ex As Exception
                Return ex.FullStackTrace
            End Try
        End Get
    End Property
    Private Shared Sub WriteLog(text As String)
        EmergencyLog?.WriteLog(text)

        ' Empty and multi-line text, such as exception details, goes only to the emergency log.
        If text.IsNullOrEmpty() = False AndAlso text.Lines.Count = 1 Then
            SessionInformation.Add(text)
        End If
    End Sub
    Public Shared Sub CheckExpiration()

        If Files.ExpiredMark.Exists Then
            Dim latestreleaseItem = UpdatableReleaseItem
            If latestreleaseItem Is Nothing Then
                StartNoGloballyExpiredVersion()
            End If
        End If

    End Sub

    Public Shared Sub StartNoGloballyExpiredVersion()
        If Files.ExpiredMark.Exists Then

            Dim expired = Files.ExpiredMark.Name

            ' Takes the first application directory that lacks a file named like the expired mark
            ' but contains an executable named after the entry assembly.
            Dim other = SydadexDirectories.SquirrelAppDirectories _
                                        .Select(Function(d) (d:=d, exe:=d.Combine($"{EntryAssembly.Name}.exe"))) _
                                        .Where(Function(a) a.d.Combine(expired).Exists = False And a.exe.Exists).Select(Function(a) a.exe) _
                                        .FirstOrDefault

            If other IsNot Nothing Then
                other.Start()
                ' The process exits only after another executable has been started; otherwise the
                ' current version keeps running.
                Environment.Exit(0)
            End If
        End If
    End Sub
End Class
