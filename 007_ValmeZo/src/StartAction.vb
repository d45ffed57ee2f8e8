' Runs an external program as an engine action and passes SQL variables as slash-style
' command-line switches built by ArgumentList. Invoke waits for the process, logs its standard
' output and treats any standard-error text as a failure.
Imports Sydadex.Sql
<SDL("START")>
<CategoryAttribute("Sistema")>
Public Class StartAction
    Inherits EngineAction
    Implements HiddenFeature
    Public Property Filename As IO.FileInfo
    Public Property Params As IEnumerable(Of ISqlVariable)
    Public Function Arguments(engine As EngineContext) As String
        Return String.Join(" ", ArgumentList(engine))
    End Function
    Public Overrides Sub Invoke(engine As EngineContext)

        Using proc = New Process
            proc.StartInfo.FileName = Filename.FullName
            proc.StartInfo.Arguments = Arguments(engine)
            proc.StartInfo.RedirectStandardError = True
            proc.StartInfo.RedirectStandardOutput = True
            proc.StartInfo.UseShellExecute = False
            proc.Start()
            Dim output = proc.StandardOutput.ReadToEnd()
            Dim err = proc.StandardError.ReadToEnd()
            proc.WaitForExit()

            ' Any text on standard error aborts the action with that text as the message, even if
            ' the process exited normally, and the output is then not logged.
            If Not String.IsNullOrEmpty(err) Then Throw New SydadexException(err)
            Logger.WriteLine(output)
        End Using
        Logger.WriteLine(Language.Literals.Executed)
    End Sub
    Private Iterator Function ArgumentList(engine As EngineContext) As IEnumerable(Of String)
        If Params IsNot Nothing Then
            For Each param In Params
                If param.Name.Contains(" ") Then Throw New SydadexException(Language.Literals.ParameterNameWithSpacesExceptionMessage)
                Dim value = param.Expression.Evaluate(engine)
                ' Only string values are passed on. Name out with value "x y" gives "/out:" plus
                ' the EntrecomillaDoble form of "x y", while a number or Nothing yields the bare
                ' switch /out.
                If TypeOf value Is String Then
                    Dim v = value.ToString()
                    If v.Contains(" ") Then v = v.EntrecomillaDoble
                    Yield $"/{param.Name}:{v}"
                Else
                    Yield $"/{param.Name}"
                End If
            Next
        End If
    End Function
End Class
