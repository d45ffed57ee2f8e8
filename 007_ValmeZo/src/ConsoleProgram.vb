' Base class for console tools that dispatches the first command-line parameter to a method marked
' with DescriptionAttribute, matched by name and argument count. TryExecute wraps Execute, which
' prints the version banner, appends the command line to a log file and runs the command. It then
' writes an audit log if auditing is on, and mails that log when the command failed and an address
' is configured. A method with ConsoleProgramAttribute creates a child program of the named type,
' links it as Parent and passes it the remaining parameters. Children read the root's arguments
' and build their tool name from that chain.
Imports System.IO
Imports System.Net.Mail
Imports System.Reflection
Imports ValmeZo.Language
Imports Sydadex.Sql

Public MustInherit Class ConsoleProgram
    ''' <summary>
    ''' Set only on child programs created in ExecuteCommand. Arguments and ToolName use it to defer
    ''' to the parent.
    ''' </summary>
    Private Property Parent As ConsoleProgram
    Private Property ParentMethod As MethodInfo
    ''' <summary>
    ''' Taken when the program is constructed. AuditExecution uses it for the log file name,
    ''' StartDate and TotalMinutes.
    ''' </summary>
    Private StartDate As Date = Date.Now
    Private _Arguments As New ConsoleArguments({})
    Public Property Arguments As ConsoleArguments
        Get
            ' Children walk up the Parent chain to the root's parsed arguments, so setting
            ' Arguments on a child has no effect on what it reads.
            If Parent IsNot Nothing Then
                Return Parent.Arguments
            Else
                Return _Arguments
            End If
        End Get
        Set(value As ConsoleArguments)
            _Arguments = value
        End Set
    End Property

    ''' <summary>
    ''' Stamped by ExecuteMethod just before invoking the command. WriteMethodExecutionDuration
    ''' reads .Value, so it only works after a command has started.
    ''' </summary>
    Protected MethodExecutionStart As Date?

    ''' <summary>
    ''' Exceptions that escape Execute, for example from SaveLog or AuditExecution, become exit code
    ''' 1 here.
    ''' </summary>
    Public Function TryExecute() As Integer
        Dim res As Integer = 0
        Try
            res = Execute()
        Catch ex As Exception
            ConsoleOutput.WriteLineError(ex.FullMessage)
            ex.ExcepcionSilenciosa
            res = 1
        Finally
            ' Runs in Finally, so the update check happens after both success and failure.
            If EntryAssembly.IsProduction Then TryUpdate()
        End Try

        Return res
    End Function

    Public Function Execute() As Integer
        ShowVersionInfo()
        SaveLog()

        Dim ret As Integer
        ' A failing command still reaches AuditExecution below with exit code 1.
        Try
            ret = ExecuteCommand(Arguments.Parameters)
        Catch ex As Exception
            ' The FullException option or auditing selects the full message. Otherwise only the
            ' shorter message is shown.
            If Me(ConsoleOptions.FullException) Or AuditOption Then
                ConsoleOutput.WriteLineError(ex.FullMessage)
            Else
                ConsoleOutput.WriteLineError(ex.EfectiveMessage)
            End If
            ret = 1
        End Try

        If AuditOption Then AuditExecution(ret)

        Return ret
    End Function

    ''' <summary>
    ''' Read from the MainFile YAML key SendFailureLogTo each time it is accessed. It is Nothing
    ''' when no MainFile is set.
    ''' </summary>
    Private ReadOnly Property SendFailureLogTo As MailAddress
        Get
            Dim yamlFile = MainFile
            If yamlFile Is Nothing Then Return Nothing

            Return yamlFile.YamlValue(Of MailAddress)("SendFailureLogTo", Nothing)
        End Get
    End Property

    Private ReadOnly Property AuditOption As Boolean
        Get
            ' Auditing is switched on either by the Audit option or by a configured failure
            ' address.
            Return Me(ConsoleOptions.Audit) Or SendFailureLogTo IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' For params {"sync","a"}, firstParam is "sync" and params becomes {"a"}. A matching
    ''' one-parameter Sync method runs and the result is 0. Empty params give Nothing, which shows
    ''' help and returns 0. An unmatched name shows an error, shows help and returns 1.
    ''' </summary>
    Private Function ExecuteCommand(params As IEnumerable(Of String)) As Integer
        Dim returnValue As Integer = 1

        Dim firstParam As String = params.FirstOrDefault()
        params = params.Skip(1).ToList
        Dim method As MethodInfo = GetMethod(firstParam, params)
        If method Is Nothing And firstParam IsNot Nothing Then
            ConsoleOutput.WriteLineError($"{Literals.UnknownArgumentColon} {firstParam}")
            Help()
            returnValue = 1
        ElseIf method Is Nothing Then
            Help()
            returnValue = 0
        ElseIf method.HasAttribute(Of ConsoleProgramAttribute) Then
            Dim programAttribute = method.GetAttribute(Of ConsoleProgramAttribute)
            Dim program As ConsoleProgram = programAttribute.ConsoleProgramType.InvokeConstructor
            program.Parent = Me
            program.ParentMethod = method

            returnValue = program.ExecuteCommand(params)
        Else
            ' The invoked method's return value is ignored. The exit code is 0 unless the method
            ' throws, in which case Execute turns it into 1.
            ExecuteMethod(method, params)
            returnValue = 0
        End If

        Return returnValue

    End Function

    ''' <summary>
    ''' Pads the argument list with Nothing for parameters not supplied. For three parameters and
    ''' one argument, two Nothing entries are appended, giving an array of length 3. Optional
    ''' parameters therefore receive Nothing instead of their declared defaults. Arguments are
    ''' passed as strings, so dispatched methods are expected to take String parameters.
    ''' </summary>
    Sub ExecuteMethod(method As MethodInfo, args As IEnumerable(Of String))
        Dim paramCount = method.GetParameters.Count
        Dim extraArgs = paramCount - args.EmptyIfNull.Count
        Dim extraNullArgs = extraArgs.Range(0).Select(Function(i) New With {i, .s = CStr(Nothing)}).Select(Function(a) a.s)
        args = args.Concat(extraNullArgs)
        Dim arrParams As String() = args.ToArray
        MethodExecutionStart = Date.Now
        method.Invoke(Me, arrParams)
    End Sub

    Sub WriteMethodExecutionDuration()
        ConsoleOutput.WriteLine("")
        ConsoleOutput.WriteLineYellow(String.Format(Literals.ActionPerformedInParameterSeconds, MethodExecutionStart.Value.SecondsElapsed(2)))
    End Sub


    ''' <summary>
    ''' ConsoleProgramAttribute methods match on name alone. Other methods also need the argument
    ''' count between the required count and the total count. Two parameters with one optional
    ''' accept 1 or 2 arguments. The first match in Methods order wins.
    ''' </summary>
    Function GetMethod(command As String, Optional args As IEnumerable(Of String) = Nothing) As MethodInfo
        Dim fittingMethods = Methods.Where(Function(m) m.Name.EsEquivalente(command))
        For Each method In fittingMethods
            Dim paramCount = method.GetParameters.Count
            Dim optionalParamCount = method.GetParameters.Where(Function(p) p.IsOptional).Count
            If method.HasAttribute(Of ConsoleProgramAttribute) Then Return method
            If args.EmptyIfNull.Count.IsBetween(paramCount - optionalParamCount, paramCount) Then Return method
        Next

        Return Nothing
    End Function
    Function Methods() As IEnumerable(Of MethodInfo)
        ' Only methods with DescriptionAttribute count as commands, both for dispatch and for
        ' help.
        Return Me.GetType.GetMethodsWithAttribute(Of DescriptionAttribute)()
    End Function

    Function HelpText() As String
        Dim sb As New Text.StringBuilder
        sb.AppendLine()
        sb.AppendLine(String.Format(Common.Language.Literals.UsageModeColonParameterCommand, ToolName()))
        sb.AppendLine()
        sb.AppendLine(Literals.WhereCommandIsOneOfTheFollowingColon)
        sb.AppendLine()
        For Each method In Methods()
            ' The condition tests the method, not the parameter. Subcommand entries list no
            ' parameters, and other methods list all of them.
            Dim printableParams = method.GetParameters.Where(Function(p) Not method.HasAttribute(Of ConsoleProgramAttribute)())
            Dim parameters As New List(Of String)({method.Name.ToLower})
            ' Each parameter prints as <name>, with * marking an optional one, for example "copy
            ' <source> <target*>".
            parameters.AddRange(printableParams.Select(Function(p) $"<{p.Name}{If(p.IsOptional, "*", "")}>"))
            Dim methodHelp = parameters.Join(" ")
            sb.AppendLine((String.Format("{0}: {1}", methodHelp, method.DescriptionAttribute)).Tabulado)
        Next

        Return sb.ToString
    End Function

    ''' <summary>
    ''' The root uses the assembly file name. Each child appends its lowercased entry method name,
    ''' giving for example "tool sub". This name appears in the usage line.
    ''' </summary>
    Private Function ToolName() As String
        If Parent Is Nothing Then
            Return Me.GetType.Assembly.Location.ToFileInfo.NameWithoutExtension
        Else
            Return $"{Parent.ToolName()} {ParentMethod.Name.ToLower}"
        End If
    End Function

    Sub ShowVersionInfo()
        ' Child programs skip the banner so it is printed once.
        If Parent IsNot Nothing Then Exit Sub
        ConsoleOutput.WriteLineYellow(EntryAssembly.LongDescription)
        ConsoleOutput.WriteLine("")
    End Sub

    Overridable Sub Help()
        ConsoleOutput.WriteLine(HelpText)
    End Sub

    ''' <summary>
    ''' Looks up the latest release for the local update info. Only outside development, and only
    ''' for immediate-update NuGet releases with a newer version, it starts a global dotnet tool
    ''' update. It does not wait for that process to finish.
    ''' </summary>
    Sub TryUpdate()
        Dim updateInfo = EntryAssembly.LocalUpdateInfo
        ' validVersion ends up Nothing when there is no update info or no release item. This is
        ' reported as an update-check failure.
        Dim updateItem = If(updateInfo Is Nothing, Nothing, UpdatesWeb.GetLastReleaseItem(updateInfo.ReleaseName))

        Dim validVersion As Version = updateItem?.SystemVersion
        If Not EntryAssembly.IsDevelopment Then
            If updateInfo Is Nothing Then
                ConsoleOutput.WriteLineError(Literals.TheUpdateInformationUPDATEBetweenParenthesesWasNotLocated)
            ElseIf updateInfo.ImmediateUpdate And updateInfo.ReleaseMode = ReleaseMode.Nuget Then
                If validVersion Is Nothing Then
                    ConsoleOutput.WriteLineError(Literals.CouldNotCheckForUpdates)
                ElseIf validVersion.IsGreaterThan(EntryAssembly.CurrentVersion) Then
                    Dim versions = {EntryAssembly.CurrentVersion.DisplayString, validVersion.DisplayString}.JoinSpace
                    ConsoleOutput.WriteLineWhite({Literals.UpdateStarts, versions.Entreparentesis}.JoinSpace)
                    Dim start As New ProcessStartInfo With {.FileName = "dotnet.exe", .Arguments = $"tool update {updateInfo.ReleaseName} --global --no-cache"}
                    ConsoleOutput.WriteLineWhite($"{start.FileName} {start.Arguments}")
                    Dim process As New Process With {.StartInfo = start}
                    process.Start()
                End If
            End If
        End If
    End Sub

    Sub SaveLog()
        ' Exits without logging when there is no BakDirectory.
        Dim logFile = SydadexDirectories.BakDirectory?.Combine("SydadexConsoleProgram.log").CreateIfNotExists
        If logFile Is Nothing Then Exit Sub

        Dim line = $"{ToIsoFormatWithTime(Date.Now)} {FullCommand}"
        ' Each run appends one timestamped line containing the quoted executable path and
        ' arguments. Retries go through TryInvokeManyTimes, and a remaining failure is caught so
        ' it does not stop the command.
        Dim logAction As Action = Sub() logFile.AddLine(line)
        Try
            logAction.TryInvokeManyTimes(3, 2500)
        Catch ex As Exception
            ex.ExcepcionSilenciosa
        End Try

    End Sub

    Public ReadOnly Property TextArguments As String
        Get
            Return Arguments.ToString
        End Get
    End Property

    ''' <summary>
    ''' Prefers an .exe next to the entry assembly and otherwise returns the assembly file itself.
    ''' </summary>
    Public Function ExeFile() As FileInfo
        Dim mainAssemblyFile = EntryAssembly.File
        Dim file = mainAssemblyFile.ChangeExtension(".exe")
        If file.Exists Then Return file
        Return mainAssemblyFile
    End Function

    ''' <summary>
    ''' Default property, so Me(ConsoleOptions.Audit) checks whether an option is present.
    ''' </summary>
    Default Public ReadOnly Property ContainsOption(opt As ConsoleOptions) As Boolean
        Get
            Return Arguments(opt)
        End Get
    End Property

    Public Function GetOption(Of T)(opt As ConsoleOptions, Optional defaultValue As T = Nothing) As T
        Return Arguments.GetOption(Of T)(opt, defaultValue)
    End Function

    Protected Overridable ReadOnly Property Description As String
        Get
            ' Sources are tried in order: the value of the Audit option, then the MainFile
            ' description, then the short command.
            Dim sources As Func(Of String)() = {
                Function() Arguments.Options.GetIfExists(ConsoleOptions.Audit.ToString).NullIfEmpty,
                Function() MainFile.Description.NullIfEmpty,
                Function() Command
                }
            Return sources.Coalesce
        End Get
    End Property

    Property MainFile As FileInfo

    Public ReadOnly Property Command As String
        Get
            ' Command uses the bare executable name, while FullCommand below quotes the full path.
            ' The log and audit use FullCommand.
            Return $"{ExeFile.NameWithoutExtension} {TextArguments}".TrimAllWhitespace
        End Get
    End Property

    Public ReadOnly Property FullCommand As String
        Get
            Return $"{ExeFile.FullName.EntrecomillaDoble} {TextArguments}".TrimAllWhitespace
        End Get
    End Property

    Sub AuditExecution(exitCode As Integer)
        ' Audit logs go under BakDirectory/Console in a monthly directory, in a file named from
        ' the start date. Runs on the same date therefore share a file name.
        Dim logFile = SydadexDirectories.BakDirectory.CombineDirectory("Console").MonthlyDirectory().Combine($"log {StartDate.IsoDateForFilename}.txt")
        ' The log body is the console output captured during the run.
        Dim log As New LogYamlFile(ConsoleOutput.OutputLog.ToString)

        log.AddDeviceInformation()
        log.AddYamlValue("StartDate", StartDate)
        ' Minutes rounded to two places. A run from 10:00:00 to 10:01:30 records 1.5.
        log.AddYamlValue("TotalMinutes", DateTime.Now.Subtract(StartDate).TotalMinutes.RoundDouble(2))
        log.AddYamlValue("ExitCode", exitCode)
        log.AddYamlValue("FullCommand", FullCommand)
        If MainFile IsNot Nothing Then log.AddYamlValue("MainFile", MainFile.FullName)
        Dim sendMail = exitCode <> 0
        If exitCode <> 0 Then
            ' A non-zero exit prefixes the title with (ERROR), and that title becomes the mail
            ' subject.
            log.Title = $"(ERROR) {Description}".NoTranslate
        Else
            log.Title = Description
        End If

        log.SaveAndCommit(logFile)
        ConsoleOutput.WriteLineGreen($"{Literals.LogSavedInColon} {logFile.FullName}")

        ' Mail is sent only when the command failed and an address is configured, with the saved
        ' log file included.
        If sendMail And SendFailureLogTo IsNot Nothing Then
            SendFailureLogTo.SendMail(log.Title, String.Empty, logFile)
            ConsoleOutput.WriteLineGreen("Correo log enviado.")
        End If
    End Sub
End Class
