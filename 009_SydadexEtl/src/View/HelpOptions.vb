Namespace Sydadex.Etl.View

    ''' <summary>
    ''' System tools the ETL editor opens for its jobs.
    ''' </summary>
    Public Module HelpOptions

        ''' <summary>
        ''' Opens the Windows Task Scheduler, where the project's jobs are scheduled.
        ''' </summary>
        Public Sub OpenTaskScheduler()
            Try
                Process.Start(New ProcessStartInfo("taskschd.msc") With {.UseShellExecute = True})
            Catch ex As Exception
                UserInteraction.Box(ex)
            End Try
        End Sub

    End Module

End Namespace
