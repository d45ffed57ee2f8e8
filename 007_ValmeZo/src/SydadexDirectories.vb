' Resolves the folders the application reads and writes. Each is a static property computed again
' on every access, except the cached local data folder. Most paths branch from a few roots. One is
' a machine-wide folder under common application data, named after the kind of run (production,
' development or test). The others are the temp folder, per-user application data, and a
' per-account folder for Windows system accounts. Configuration folders are chosen from machine
' configuration settings, and their production variants are guarded for use in test runs only.
Imports System.IO
Imports ValmeZo.Language.Literals
Imports Sydadex.Sql

Public MustInherit Class SydadexDirectories
    Implements IStatic

    ''' <summary>
    ''' Always the production folder name, used where a test run must reach production paths
    ''' whatever Name returns.
    ''' </summary>
    Friend Const ProductionName As String = "Sydadex"

    Private Shared _LocalDataDirectory As DirectoryInfo

    Public Shared ReadOnly Property Name As String
        Get
            ' Testing is checked before development, so a test run from a development build
            ' still gets "Sydadex Test".
            If CurrentDomain.IsTesting Then
                Return "Sydadex Test"
            ElseIf EntryAssembly.IsDevelopment Then
                Return "Sydadex Dev"
            Else
                Return ProductionName
            End If
        End Get
    End Property

    Public Shared ReadOnly Property SecretsDirectory As DirectoryInfo
        Get
            Return MachineDirectory.CombineDirectory("Secrets")
        End Get
    End Property

    Public Shared ReadOnly Property MachineProjectsDirectory As DirectoryInfo
        Get
            Return MachineDirectory.CombineDirectory("Projects")
        End Get
    End Property

    Public Shared ReadOnly Property MachineDirectory As DirectoryInfo
        Get
            ' Any exception while resolving the folder gives Nothing instead of propagating, and
            ' the ?. gives Nothing when CommonApplicationData is Nothing.
            Try
                Return Sydadex.Sql.Directories.CommonApplicationData?.CombineExistingDirectory(Name)
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    Public Shared ReadOnly Property ProductionMachineDirectory As DirectoryInfo
        Get
            ' Guarded so that only a test run reaches the production machine folder, bypassing the
            ' test-specific Name.
            NotExpectedException.Assert(CurrentDomain.IsTesting, "Problema imprevisto.")

            Return Sydadex.Sql.Directories.CommonApplicationData?.CombineExistingDirectory(ProductionName)
        End Get
    End Property

    Public Shared ReadOnly Property SystemUserDirectory As DirectoryInfo
        Get
            ' Ordinary user accounts and non-Windows devices get Nothing, so only a Windows system
            ' account uses the fixed C: folder.
            If Not CurrentProcess.IsWindowsSystemAccount Then
                Return Nothing
            ElseIf Not Device.IsWindows Then
                Return Nothing
            Else

                Dim result As DirectoryInfo = "C:/Sydadex SystemAccount".ToDirectoryInfo.CreateIfNotExists()

                ' Non-production runs add a Name level, e.g. "C:/Sydadex SystemAccount/Sydadex
                ' Dev/NT AUTHORITY/<user>", so they stay apart from production.
                If Not EntryAssembly.IsProduction Then
                    result = result.CombineDirectory(Name)
                End If

                ' Domain and then user name, so each service identity, such as a single app pool,
                ' gets its own folder.
                Return result.CombineDirectory(System.Environment.UserDomainName).CombineDirectory(System.Environment.UserName).CreateIfNotExists()
            End If
        End Get
    End Property

    Public Shared ReadOnly Property UserProfileDirectory As DirectoryInfo
        Get
            Return System.Environment.GetFolderPath(System.Environment.SpecialFolder.UserProfile).ToDirectoryInfo()
        End Get
    End Property

    Public Shared ReadOnly Property DotnetToolsDirectory As DirectoryInfo
        Get
            Return UserProfileDirectory.CombineDirectory(".dotnet\tools")
        End Get
    End Property

    Public Shared ReadOnly Property TempDirectory As DirectoryInfo
        Get
            ' System accounts get Temp inside their per-account folder. Everyone else gets a Name
            ' subfolder of the platform temp folder, for example Temp\Sydadex Dev for a
            ' development build.
            If CurrentProcess.IsWindowsSystemAccount Then
                Return SystemUserDirectory.CombineExistingDirectory("Temp")
            Else
                Return Sydadex.Sql.Directories.TempDirectory.CombineExistingDirectory(Name)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ConfigurationDirectory As DirectoryInfo
        Get
            ' There are three cases. When machine configuration is disabled, the default folder is
            ' used. When it is enabled with an explicit folder, that folder is used. When it is
            ' enabled without one, MachineDirectory is used. Any exception yields Nothing.
            Try
                If Not Config.Machine.UseMachineConfiguration Then
                    Return DefaultConfigurationDirectory
                ElseIf Config.Machine.ConfigurationDirectory IsNot Nothing Then
                    Return Config.Machine.ConfigurationDirectory
                Else
                    Return MachineDirectory
                End If
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    Public Shared ReadOnly Property CliConfigurationDirectory As DirectoryInfo
        Get
            Dim toolReleaseName As String

            toolReleaseName = EntryAssembly.ToolReleaseName

            ' In a test run the declared release name is ignored, so the result is
            ' ConfigurationDirectory/tests-cli even for an application that declares none.
            If CurrentDomain.IsTesting Then
                toolReleaseName = "tests"
            End If

            ' Outside tests an application without a release name gets an exception. Otherwise,
            ' for example, release name "foo" maps to the folder "foo-cli".
            If toolReleaseName Is Nothing Then
                Throw New NotExpectedException(Language.Literals.TheApplicationDoesNotDeclareItsReleaseNameColonItIsNotACliApplication)
            End If

            Return ConfigurationDirectory.CombineDirectory($"{toolReleaseName}-cli".NoTranslate)
        End Get
    End Property

    Public Shared ReadOnly Property ProductionConfigurationDirectory As DirectoryInfo
        Get
            Dim machineConfiguration As MachineConfig
            Dim machineConfigurationFile As FileInfo
            NotExpectedException.Assert(CurrentDomain.IsTesting, "Problema imprevisto.")

            ' Reads the production machine configuration file, not the current run's
            ' Config.Machine.
            machineConfigurationFile = ProductionMachineDirectory.Combine(Files.Machine.Name)

            machineConfiguration = New MachineConfig(machineConfigurationFile)

            If Not machineConfiguration.UseMachineConfiguration Then
                ' Sibling of the default folder, e.g. ".../Sydadex Test" becomes
                ' ".../Sydadex".
                Return DefaultConfigurationDirectory.Parent.CombineDirectory(ProductionName)

            Else
                ' Unlike ConfigurationDirectory, there is no MachineDirectory fallback here: an
                ' enabled production machine configuration must name a folder.
                NotExpectedException.Assert(machineConfiguration.ConfigurationDirectory IsNot Nothing, "Problema imprevisto.")
                Return machineConfiguration.ConfigurationDirectory
            End If
        End Get
    End Property

    Public Shared ReadOnly Property DefaultConfigurationDirectory As DirectoryInfo
        Get
            Dim result As DirectoryInfo

            ' These two products share the machine-wide folder. Every other product gets a
            ' per-user folder under user application data, named by Name.
            If EntryAssembly.Product.IsIn(SydadexProducts.TalviRia, SydadexProducts.SydadexServer) Then
                result = MachineDirectory
            Else
                result = Sydadex.Sql.Directories.UserApplicationDataDirectory.CombineExistingDirectory(Name)
            End If

            result.CreateIfNotExists()

            Return result
        End Get
    End Property

    Public Shared ReadOnly Property SydadexAppsDirectory As DirectoryInfo
        Get
            ' Parent of Program Files (x86), e.g. "C:\Sydadex Apps".
            Return Sydadex.Sql.Directories.ProgramFiles86.Parent.CombineDirectory("Sydadex Apps")
        End Get
    End Property

    Public Shared ReadOnly Property CacheDirectory As DirectoryInfo
        Get
            Return TempDirectory.CombineDirectory("Cache").CreateIfNotExists()
        End Get
    End Property

    Public Shared ReadOnly Property BakDirectory As DirectoryInfo
        Get
            ' The candidates are wrapped in lambdas so each lookup is deferred to Coalesce. They
            ' are listed in order: the configured backup folder, then LocalAppData\BAKS, then the
            ' temp BAKS folder. The final ?. skips folder creation when Coalesce returns Nothing.
            Return New Func(Of DirectoryInfo)() {Function() Config.Common?.BakDirectory,
                    Function() Sydadex.Sql.Directories.LocalAppDataDirectory?.CombineDirectory("BAKS"),
                    Function() TempDirectory?.CombineDirectory("BAKS")}.Coalesce?.CreateIfNotExists
        End Get
    End Property

    Public Shared ReadOnly Property LocalDataDirectory As DirectoryInfo
        Get
            ' Computed once and kept in the shared field, so a later change of configuration does
            ' not move it for the rest of the process.
            If _LocalDataDirectory Is Nothing Then
                Dim dir As DirectoryInfo
                Dim dirName As String = "info"

                ' For example, an entry assembly in .../MyApp/app-1.2.0 stores its data in
                ' .../MyApp/info, a folder shared by sibling app- folders. Otherwise MyTool.exe
                ' gets DefaultConfigurationDirectory/info-MyTool.
                If EntryAssembly.Directory.Name.StartsWith("app-") Then
                    'data almacenado en app-..., para que no se regenere despues de reiniciar
                    dir = EntryAssembly.Directory.Parent
                Else
                    dir = DefaultConfigurationDirectory
                    dirName = $"{dirName}-{EntryAssembly.File.NameWithoutExtension()}"
                End If

                _LocalDataDirectory = dir.CombineExistingDirectory(dirName)
            End If

            Return _LocalDataDirectory
        End Get
    End Property

    Public Shared ReadOnly Property ExceptionsDirectory As DirectoryInfo
        Get
            Return MachineDirectory.CombineDirectory("exceptions").MonthlyDirectory
        End Get
    End Property

    Public Shared ReadOnly Property MapsDirectory As DirectoryInfo
        Get
            ' Built on TempDirectory, so a system account gets these folders inside its own
            ' account folder.
            Return TempDirectory.CombineExistingDirectory("Maps")
        End Get
    End Property

    Public Shared ReadOnly Property UpdatesDirectory As DirectoryInfo
        Get
            Return TempDirectory.CombineExistingDirectory("Updates")
        End Get
    End Property

    Public Shared ReadOnly Property CopiesDirectory As DirectoryInfo
        Get
            Return MachineDirectory.CombineDirectory("Copies")
        End Get
    End Property

    Public Shared ReadOnly Property MirrorDirectory As DirectoryInfo
        Get
            Dim result As DirectoryInfo = TryMirrorDirectory
            ' Throwing counterpart of TryMirrorDirectory, for callers that cannot proceed without
            ' a configured backup folder.
            If result Is Nothing Then Throw New SydadexException(BakDirectoryNotSpecified)
            Return result
        End Get
    End Property

    Public Shared ReadOnly Property TryMirrorDirectory As DirectoryInfo
        Get
            ' Only the configured backup folder counts here. BakDirectory's LocalAppData and temp
            ' fallbacks are not used, so without that setting the result is Nothing.
            Return Config.Common?.BakDirectory?.CombineDirectory(".gh-mirror")
        End Get
    End Property

    Public Shared ReadOnly Property SquirrelRoot As DirectoryInfo
        Get
            ' Folder holding the Squirrel launcher file, or Nothing when Files.SquirrelLauncher is
            ' Nothing.
            Return Files.SquirrelLauncher?.Directory
        End Get
    End Property

    Public Shared ReadOnly Property SquirrelAppDirectories As IEnumerable(Of DirectoryInfo)
        Get
            Dim root As DirectoryInfo

            root = SquirrelRoot

            ' A missing launcher or folder yields an empty sequence rather than an error.
            If root Is Nothing OrElse Not root.Exists Then Return {}

            ' Pairs each app-* folder with the result of TryToVersion. Folders where that result
            ' is Nothing are dropped on the next line.
            Dim dirs = root.GetDirectories("app-*").Select(Function(dir As DirectoryInfo) New With {dir, .v = dir.TryToVersion})
            Dim validos = dirs.Where(Function(a) a.v IsNot Nothing)

            ' Sorted by the parsed value with the highest first. ToList takes a snapshot, so
            ' enumerating the result twice does not scan the disk again.
            Return validos.OrderByDescending(Function(a) a.v).Select(Function(a) a.dir).ToList
        End Get
    End Property

End Class
