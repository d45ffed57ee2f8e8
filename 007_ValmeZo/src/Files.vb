''' <summary>
''' Gives one place for the locations of the program's data, configuration and tool files, each
''' exposed as a shared read-only FileInfo built on demand from the SydadexDirectories or
''' Sydadex.Sql.Directories roots. Most properties only compose a path and leave it to the caller to
''' test whether the file exists. The tool lookups (text editor, ODBC administrator, updater,
''' launcher) look at Exists to choose among candidates. Name-based searches go through
''' FindFilesInPathVariableDirectories, which scans the default directories, and then
''' FirstInPathsOrder, which ranks several hits by the order of those directories. The first use of
''' any shared member runs the shared constructor, which creates the machine file.
''' </summary>
Public MustInherit Class Files
    Implements Sydadex.Sql.IStatic

    Public Const ProjectFileName As String = "Sydadex.etlproj"
    Public Const SiteConfigFileName As String = "site.config"
    Public Const ReadmeMd As String = "README.md"
    Public Const Readme As String = "README"

    ''' <summary>
    ''' Runs once, before the first use of any shared member, so the machine file is created by then
    ''' whenever MachineDirectory resolves; the ?. turns this into a no-op when that directory is
    ''' Nothing.
    ''' </summary>
    Shared Sub New()
        Machine?.CreateIfNotExists()
    End Sub

    Public Shared ReadOnly Property Machine As IO.FileInfo
        Get
            ' Each read also calls CreateIfNotExists, so callers get a path that has been created
            ' on disk, and the ?. chain yields Nothing when MachineDirectory is Nothing.
            Return SydadexDirectories.MachineDirectory?.Combine("machine.txt")?.CreateIfNotExists()
        End Get
    End Property

    Public Shared ReadOnly Property ServerConfiguration As IO.FileInfo
        Get
            Return SydadexDirectories.MachineDirectory?.Combine("server.userdata")
        End Get
    End Property

    Public Shared ReadOnly Property InstancesData As IO.FileInfo
        Get
            ' The ?. returns Nothing instead of throwing when there is no local data directory.
            Return SydadexDirectories.LocalDataDirectory?.Combine("instances.data")
        End Get
    End Property

    Public Shared ReadOnly Property HistoryData As IO.FileInfo
        Get
            Return SydadexDirectories.LocalDataDirectory.Combine("history.data")
        End Get
    End Property

    Public Shared ReadOnly Property CurrentVersion As IO.FileInfo
        Get
            Return SydadexDirectories.LocalDataDirectory.Combine("CurrentVersion.txt")
        End Get
    End Property

    Public Shared ReadOnly Property Licence As IO.FileInfo
        Get
            Return SydadexDirectories.MachineDirectory?.Combine("licence")
        End Get
    End Property

    Public Shared ReadOnly Property CommonConfiguration As IO.FileInfo
        Get
            Return SydadexDirectories.ConfigurationDirectory?.Combine("common.userdata")
        End Get
    End Property

    Public Shared ReadOnly Property Path As IO.FileInfo
        Get
            Return Sydadex.Sql.Directories.PathFile
        End Get
    End Property

    Public Shared ReadOnly Property CurrentAppConfiguration As IO.FileInfo
        Get
            ' Names the file after the running entry assembly, so an assembly named Loader maps to
            ' config-Loader.txt through AppConfiguration.
            Return AppConfiguration(EntryAssembly.AssemblyName)
        End Get
    End Property

    Public Shared Function AppConfiguration(assemblyName As String) As IO.FileInfo
        ' The name is inserted as given into config-<assemblyName>.txt, so it must be valid inside
        ' a file name.
        Return SydadexDirectories.ConfigurationDirectory.
            Combine($"config-{assemblyName}.txt")
    End Function

    ''' <summary>The survey service's token and connection (TypeformConfig).</summary>
    Public Shared ReadOnly Property TypeformToken As IO.FileInfo
        Get
            Return SydadexDirectories.ConfigurationDirectory.Combine("typeform.userdata")
        End Get
    End Property

    Public Shared ReadOnly Property JobsConfiguration As IO.FileInfo
        Get
            Return SydadexDirectories.ConfigurationDirectory.Combine("config-TalteTix.json")
        End Get
    End Property

    Public Shared ReadOnly Property ErpConfiguration As IO.FileInfo
        Get
            Return SydadexDirectories.ConfigurationDirectory.Combine("cronoerp.userdata")
        End Get
    End Property

    Public Shared ReadOnly Property RecentCatalogs As IO.FileInfo
        Get
            Return SydadexDirectories.ConfigurationDirectory.Combine("RencentlyUsedCatalogs.userdata")
        End Get
    End Property

    Public Shared ReadOnly Property ExternalResources As IO.FileInfo
        Get
            Return SydadexDirectories.ConfigurationDirectory.Combine("external_resources.userdata")
        End Get
    End Property

    Public Shared ReadOnly Property GithubUsers As IO.FileInfo
        Get
            Return SydadexDirectories.MachineDirectory.Combine("github_users.txt")
        End Get
    End Property

    Public Shared ReadOnly Property DefaultTextEditor As IO.FileInfo
        Get
            ' Falls through three choices: the configured editor if it is set and exists on disk,
            ' else the VisualStudioCode result, else Notepad; the inner If(a, b) moves on to
            ' Notepad only when VisualStudioCode returns Nothing.
            Return If(Config.Common.DefaultTextEditor.IsNotNullAndExists, Config.Common.DefaultTextEditor, If(VisualStudioCode, Notepad))
        End Get
    End Property

    Public Shared ReadOnly Property VisualStudioCode As IO.FileInfo
        Get
            ' Tries the per-user install location under local app data first.
            Dim response As IO.FileInfo = Sydadex.Sql.Directories.LocalAppDataDirectory.Combine("Programs\Microsoft VS Code\code.exe")
            If Not response.Exists Then
                ' Otherwise finds the code.cmd launcher on the search path and looks for Code.exe
                ' at the top of the folder above it; SingleOrDefault gives Nothing when no such
                ' file is there.
                Dim cmd = FindExecutable("code.cmd")
                If cmd.Exists Then
                    response = cmd.ParentDirectory.
                        FindFilesTopDirectory("Code.exe").
                        SingleOrDefault
                End If
            End If
            Return response
        End Get
    End Property

    Public Shared ReadOnly Property OdbcAdministrator As IO.FileInfo
        Get
            ' Picks the administrator that matches the bitness of the running process.
            Return If(EntryAssembly.IsRunningArchitecture32, OdbcAdministrator32, OdbcAdministrator64)
        End Get
    End Property

    Public Shared ReadOnly Property IisApplicationHostConfig As IO.FileInfo
        Get
            Return Environment.GetFolderPath(Environment.SpecialFolder.System).ToDirectoryInfo().
                CombineDirectory("inetsrv").
                CombineDirectory("config").
                Combine("applicationHost.config")
        End Get
    End Property

    Public Shared ReadOnly Property OdbcAdministrator64 As IO.FileInfo
        Get
            Dim response As IO.FileInfo
            Dim candidate As IO.FileInfo = Nothing
            ' A 64-bit process sees the real 64-bit System folder, but file system redirection
            ' sends a 32-bit process to the 32-bit copy. For that reason no candidate is formed
            ' when the process is not 64-bit, and Nothing is returned.
            If EntryAssembly.IsRunningArchitecture64 Then
                candidate = Environment.GetFolderPath(Environment.SpecialFolder.System).ToDirectoryInfo.
                    Combine("odbcad32.exe")
            End If
            response = If(candidate IsNot Nothing AndAlso candidate.Exists, candidate, Nothing)
            Return response
        End Get
    End Property

    Public Shared ReadOnly Property OdbcAdministrator32 As IO.FileInfo
        Get
            Dim response As IO.FileInfo
            ' SystemX86 is the folder of 32-bit system binaries, so the odbcad32.exe found here is
            ' the 32-bit administrator.
            Dim candidate = Environment.GetFolderPath(Environment.SpecialFolder.SystemX86).ToDirectoryInfo.
                Combine("odbcad32.exe")
            response = If(candidate.Exists, candidate, Nothing)
            Return response
        End Get
    End Property

    Public Shared ReadOnly Property Notepad As IO.FileInfo
        Get
            ' Found only if the folder holding notepad.exe is among the default directories that
            ' FindExecutable searches.
            Return FindExecutable("notepad.exe")
        End Get
    End Property

    ''' <summary>Squirrel's Update.exe in the launcher's folder (SydadexDirectories.SquirrelRoot); Nothing when it is not there.</summary>
    Public Shared ReadOnly Property UpdateExe As IO.FileInfo
        Get
            Dim file = SydadexDirectories.SquirrelRoot?.Combine("Update.exe")
            Return If(file IsNot Nothing AndAlso file.Exists, file, Nothing)
        End Get
    End Property

    Public Shared ReadOnly Property SquirrelLauncher As IO.FileInfo
        Get
            Dim entry = EntryAssembly.File
            Dim name = entry.NameWithoutExtension()
            ' Looks one folder above the entry assembly's folder for an exe with the same base
            ' name, e.g. C:\Tools\current\Tool.dll maps to C:\Tools\Tool.exe.
            Return entry.Directory.Parent.Combine($"{name}.exe".NoTranslate()).IfExists()
        End Get
    End Property

    Public Shared ReadOnly Property ExpiredMark As IO.FileInfo
        Get
            ' A marker beside the entry assembly; only the path is built here, and testing whether
            ' it exists is left to the caller.
            Return Reflection.Assembly.GetEntryAssembly().Location.ToFileInfo.Directory.Combine("expired.txt")
        End Get
    End Property

    Public Shared ReadOnly Property EmergencyStop As IO.FileInfo
        Get
            ' Same folder as ExpiredMark, under the name stop.txt.
            Return Reflection.Assembly.GetEntryAssembly().Location.ToFileInfo.Directory.Combine("stop.txt")
        End Get
    End Property

    Public Shared Function FindMetadata(name As String) As IO.FileInfo
        If name Is Nothing Then
            Return Nothing
        End If
        ' A name starting with { or a rooted path is taken as a location rather than searched for;
        ' Or evaluates both tests.
        If name.StartsWith("{") Or name.IsPathRooted() Then
            Return name.ToFileInfo.IfExists
        Else
            ' A bare name gets the metadata extension, e.g. sales becomes sales.metadata; a name
            ' that already contains a dot is searched as given.
            If Not name.Contains(".") Then
                name = $"{name}.{FileExtensions.metadata.ToString}"
            End If
            Dim files = FindFilesInPathVariableDirectories(name).ToList

            Return FirstInPathsOrder(files)
        End If
    End Function

    Public Shared Function FindExecutable(name As String) As IO.FileInfo
        ' A rooted path bypasses the directory search entirely.
        If IO.Path.IsPathRooted(name) Then
            Return name.ToFileInfo.IfExists
        End If
        Dim response As List(Of IO.FileInfo)
        ' With an extension the exact name is searched. Without one, every name.* match is
        ' collected and filtered to executables, so code can match code.cmd or code.exe.
        If name.Contains(".") Then
            response = FindFilesInPathVariableDirectories(name).ToList
        Else
            response = FindFilesInPathVariableDirectories($"{name}.*").
                Where(Function(f) f.IsExecutable).ToList
        End If

        Return FirstInPathsOrder(response)
    End Function

    Private Shared Function FirstInPathsOrder(files As IEnumerable(Of IO.FileInfo)) As IO.FileInfo
        ' With zero or one candidate there is nothing to rank, so the single file, or Nothing, is
        ' returned.
        If files.Count() <= 1 Then
            Return files.SingleOrDefault
        Else
            ' Folder names are lowercased on both sides so the match ignores case, and each file
            ' ranks by the position of its folder in DefaultDirectories; e.g. a hit in the second
            ' directory beats one in the fifth. Equal ranks keep the full-name order, because
            ' OrderBy is stable.
            Dim order = Sydadex.Sql.Directories.DefaultDirectories.Select(Function(d) d.FullName.ToLower()).ToList()
            Return files.OrderBy(Function(f) order.IndexOf(f.Directory.FullName.ToLower())).FirstOrDefault.
                IfIsNull(files.First)
        End If
    End Function

    Public Shared Function FindFilesInPathVariableDirectories(pattern As String) As IEnumerable(Of IO.FileInfo)
        Dim response As New List(Of IO.FileInfo)
        ' An invalid pattern skips the scan and yields an empty list rather than an error.
        If pattern.IsValidFilenamePattern Then

            For Each pathDir In Sydadex.Sql.Directories.DefaultDirectories
                ' Only the top level of each directory is searched, not its subfolders.
                response.AddRange(pathDir.FindFilesTopDirectory(pattern))
            Next
        End If
        ' After DistinctFiles, the files are sorted by full name so the result has a fixed order
        ' that later ranking keeps for ties.
        Return response.DistinctFiles.OrderBy(Function(f) f.FullName).ToList

    End Function

    Public Shared ReadOnly Property WebServerAmazonKey As IO.FileInfo
        Get
            Return SydadexDirectories.MachineDirectory.Combine("WebServerAmazonKey.json")
        End Get
    End Property

    Public Shared ReadOnly Property SydadexAIConfig As IO.FileInfo
        Get
            Return SydadexDirectories.MachineDirectory.Combine("cronoai.json")
        End Get
    End Property

    Public Shared ReadOnly Property CliConfiguration As IO.FileInfo
        Get
            Return SydadexDirectories.CliConfigurationDirectory.Combine("cli-config.json")
        End Get
    End Property

    Public Shared ReadOnly Property SydadexAPIConfig As IO.FileInfo
        Get
            Return SydadexDirectories.MachineDirectory.Combine("sydadexApi.json")
        End Get
    End Property

    Public Shared ReadOnly Property SydadexBotConfiguration As IO.FileInfo
        Get
            ' Reuses CliConfiguration's file name, so this file is also named cli-config.json, but
            ' it lives under the common application data folder in Sydadex\sydadex-bot-cli.
            Return Sydadex.Sql.Directories.CommonApplicationData?.CombineDirectory("Sydadex").CombineDirectory("sydadex-bot-cli").Combine(CliConfiguration.Name)

        End Get
    End Property

End Class
