' Entry point that runs a single job when the first argument resolves to a job file, or otherwise
' starts the normal application.
Imports ValmeZo
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Paneles

Friend Module Start

   <STAThread()> Public Sub Main(ByVal params() As String)

      Dim oFile As FileLocation = Nothing
      If params.Length > 0 Then

         oFile = params.First.TryToFileLocation
         ' An argument that is not a readable .job path is looked up as a job name in the jobs
         ' configuration.
         If oFile Is Nothing OrElse oFile.FileExtension <> FileExtensions.job Then
            '- search action by name in jobs config
            oFile = JobsConfiguration.GetJobByName(params.First)?.File
         End If

      End If
      If oFile IsNot Nothing Then

         Dim oApp As New Application
         Dim oCtx As EngineContext = oFile.EngineContext
         Dim oAction As EngineAction = oFile.SydadexDeserialize(Of EngineAction)

         ' Only the last command-line argument is checked, so the immediate flag must come after
         ' the job argument.
         Dim bInmediate As Boolean = Environment.GetCommandLineArgs.Last.ToLower.IsIn("\i", "\inmediate", "/i", "/inmediate", "-i", "-inmediate")

         ' In immediate mode the panel starts the action on load and closes when it finishes.
         Paneles.VentanaBase.MostrarVentana(New PanelEjecucion(oAction, oCtx) With {.StartOnLoad = bInmediate, .CloseOnFinish = bInmediate})
         Return

      End If

      DorsaVel.Start.Main(Of Application)()

   End Sub

End Module
