' Launches an executable with fixed arguments, waits for it up to a time limit and keeps its
' combined output in Result. Invoke checks that the file exists, echoes the command line to the
' engine and trace, then blocks on the asynchronous Execute. A failure is written to a temp file
' and rethrown, and elapsed time is reported in either case.
Imports System.Text
Imports System.Threading
Imports System.Threading.Tasks
Imports Sydadex.Sql
Public Class StartExecutableAction
    Inherits EngineAction
    Private ReadOnly Executable As IO.FileInfo
    Private ReadOnly Params As IEnumerable(Of String)
    Public Property Result As String
    Public Property EnvironmentVariables As New Dictionary(Of String, String)
    Private ReadOnly Timeout As TimeSpan = ExtensionesDeInteger.MinutesToTimeSpan(10)

    Sub New(executable As IO.FileInfo, params As IEnumerable(Of String))
        Me.Executable = executable
        Me.Params = params
    End Sub
    Public Overrides Sub Invoke(engine As EngineContext)
        Dim args = String.Join(" ", Params)
        ' Single quotes in the parameters become double quotes, so arguments can be written quoted
        ' with apostrophes.
        args = args.Replace("'", """")
        If Not Executable.ExistsNow Then Throw New IO.FileNotFoundException(Executable.FullName)
        Dim text = $"{Executable.FullName.EntrecomillaDoble()} {args}"
        engine.WriteText(text)
        Trace.WriteLine(text)
        Dim chrono = Date.Now
        Try
            Execute(Executable, args).SyncResult()
        Catch ex As Exception
            TempDirectory.Combine($"StartExecutableAction EXC {Date.Now.ToValidFilename}.txt").WriteText(ex.FullMessage)
            Throw
        Finally
            If engine IsNot Nothing Then
                engine.WriteText(String.Format(Language.Literals.ExecutedInParameterS, chrono.SecondsElapsed(2).ToString("N0")))
            End If
            ' Under the Windows system account, the command line and Result are also saved to a
            ' timestamped temp file, whether or not the run failed.
            If CurrentProcess.IsWindowsSystemAccount Then
                Dim s As New StringBuilder
                s.AppendLine(text.AddCrLf.AddCrLf)
                s.AppendLine(Result)
                Dim name = $"{NameOf(StartExecutableAction)} {Date.Now.ToValidFilename()}.txt"
                Dim file = TempDirectory.Combine(name)
                file.WriteText(s.ToString())
            End If
        End Try
    End Sub
    Public Async Function Execute(executable As IO.FileInfo, args As String) As Task
        Dim name = executable.FullName.Replace("'", """")
        Using proc As New Process()
            With proc.StartInfo
                .FileName = name
                .Arguments = args
                .UseShellExecute = False
                .RedirectStandardOutput = True
                .RedirectStandardError = True
                .CreateNoWindow = True
                .StandardOutputEncoding = System.Text.Encoding.UTF8
                .StandardErrorEncoding = System.Text.Encoding.UTF8
                ' For npm under the system account, the cache is pointed into the temp directory.
                ' EnvironmentVariables are applied afterwards, so an entry there overrides this.
                If CurrentProcess.IsWindowsSystemAccount And (Me.Executable.NameWithoutExtension = "npm") Then
                    proc.StartInfo.Environment("NPM_CONFIG_CACHE") = TempDirectory.Combine("npm-cache").FullName
                End If
            End With
            For Each kvp In EnvironmentVariables
                proc.StartInfo.Environment(kvp.Key) = kvp.Value
            Next kvp
            proc.Start()

            ' Both reads start before the wait, so the child can keep writing to either pipe
            ' without its buffer filling while WaitForExit blocks.
            Dim outputTask = proc.StandardOutput.ReadToEndAsync()
            Dim errorTask = proc.StandardError.ReadToEndAsync()

            ' Espera a que ambas tareas de lectura se completen o que expire el tiempo de espera del proceso
            Dim finished = proc.WaitForExit(CInt(Me.Timeout.TotalMilliseconds))
            ' Timeout, built from 10 by MinutesToTimeSpan, bounds the wait. On expiry the process
            ' is killed and waited for, so the streams close and both reads can finish.
            If Not finished Then
                proc.Kill()
                proc.WaitForExit()
            End If

            Await Task.WhenAll(outputTask, errorTask)

            ' Ahora obtienes el resultado de las tareas completadas con segu
            Dim output = Await outputTask
            Dim err = Await errorTask
            Result = $"{output}{Environment.NewLine}{err}"
            ' Result is set before the timeout is raised, so the output of a killed process still
            ' reaches the dump in Invoke.
            If Not finished Then Throw New TimeoutException(String.Format(Language.Literals.HasNotFinishedAfterWaitingForParameterS, Me.Timeout.TotalSeconds))
        End Using
    End Function

End Class
