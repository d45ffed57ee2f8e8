' Runs an emergency procedure when a marker file exists: each step is recorded in an in-memory log
' and in the session information, a forced update routine is handed to the session information,
' and the procedure always ends by appending runtime details and mailing the log. Check must run
' first for steps to reach the mailed log, while WriteLog also works without it.
Imports ValmeZo
Imports ValmeZo.ExtensionesDeString
Imports Sydadex.Sql

Public NotInheritable Class EmergencyStop
    Implements IStatic

    Private Shared EmergencyLog As VerySimpleLog

    Public Shared Sub Check()

        ' Without the marker file nothing happens and EmergencyLog stays Nothing.
        If Files.EmergencyStop.Exists Then

            EmergencyLog = New VerySimpleLog

            WriteLog($"Se ha encontrado: {Files.EmergencyStop.FullName}")
            Try
                SessionInformation.Add("Emergency Stop", Sub() ForceUpdate())
            Catch ex As Exception
                WriteLog("")
                WriteLog(Underlined("EXCEPTION"))
                WriteLog(ex.FullMessage)
            Finally
                WriteLog("")
                WriteLog(Underlined("INFO"))
                WriteLog(RuntimeInfo)
                ' Inside Finally, so the mail is sent even when registering the update throws.
                EmergencyLog.Send("Emergency Stop")
            End Try

        End If

    End Sub

    Public Shared Sub ForceUpdate()
        WriteLog("Se inicia la actualización forzosa.")
        Dim LastRelease = AutomaticUpdates.TryGetLastReleaseItem(Nothing)
        If LastRelease Is Nothing Then
            WriteLog("No se ha encontrado la actualización.")
        Else
            WriteLog($"Se ha encontrado una actualización ({LastRelease.Version}).")
            If SydadexDirectories.SquirrelRoot Is Nothing Then
                WriteLog("No se ha encontrado SquirrelRoot.")
            ElseIf Not EntryAssembly.IsLastVersionInstalled Then
                WriteLog("No se está ejecutando la versión instalada más reciente.")
            ElseIf LastRelease.Version.TryToVersion.IsGreaterThan(EntryAssembly.CurrentVersion) Then
                WriteLog("Se inicia la descarga y descomprensión de la actualización.")
                Dim Nuget = AutomaticUpdates.DownloadNugetToTempDirectory(LastRelease, Nothing)
                WriteLog($"Se ha descargado '{Nuget?.FullName}'")
                Dim Emp = AutomaticUpdates.UnzipNuget(Nuget, LastRelease, Nothing)
                WriteLog($"Se de descomprimido en '{Emp.FullName}'")
            Else
                WriteLog("La actualización encontrada es anterior o igual a la actual.")
            End If
        End If
        WriteLog("Ha finalizado la actualización forzosa.")
    End Sub

    Private Shared ReadOnly Property RuntimeInfo As String
        Get
            ' Falls back to the stack trace so the Finally block in Check still has text to mail.
            Try
                Return New RuntimeInfo().JsonSerialize
            Catch ex As Exception
                Return ex.FullStackTrace
            End Try
        End Get
    End Property

    Private Shared Sub WriteLog(text As String)

        ' Null-conditional: calls made outside Check only reach the session information.
        EmergencyLog?.WriteLog(text)

        'Si hay más de una línea, no se guarda el texto en la SessionInformation porque no es más que puro ruido.
        If Not text.IsNullOrEmpty AndAlso text.Lineas.Count = 1 Then

            SessionInformation.Add(text)

        End If

    End Sub

End Class
