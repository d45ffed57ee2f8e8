' Defines the individual steps of a release. Each step is a DeployAction whose InvokeDeploy does
' one job and whose ShortDescription names it. Steps that run an external program derive from
' ReleaseToolAction, whose RunTool checks the deploy environment's tool file and passes a shell
' command to the engine. The steps keep no shared state and are linked only by the paths they use.
' SquirrelNugetAction writes NugetPackage and SquirrelReleasifyAction reads it, so packing has to
' run before releasify.
Imports System.IO
Imports Amazon.S3.Model
Imports ValmeZo
Imports Sydadex.Sql

''' <summary>Runs one tool of the deploy environment (a file that must exist) with its arguments.</summary>
Public MustInherit Class ReleaseToolAction
    Inherits DeployAction

    ''' <summary>
    ''' An unset or absent tool throws FileNotFoundException, with the step's description and the
    ''' path (Nothing when unset), before anything runs.
    ''' </summary>
    Protected Sub RunTool(tool As FileInfo, engine As EngineContext, ParamArray arguments As String())
        If tool Is Nothing OrElse Not tool.Exists Then Throw New FileNotFoundException(ShortDescription, tool?.FullName)
        engine.Execute(New ShellCommandAction With {.Executable = tool, .Arguments = arguments, .Description = ShortDescription})
    End Sub

    Protected Shared Sub CopyDirectory(source As DirectoryInfo, target As DirectoryInfo)
        target.Create()
        ' Only files are enumerated, so empty source folders are not recreated. Each file keeps
        ' its path relative to source and overwrites any existing file: C:\out\x\a.dll copied from
        ' C:\out goes to target\x\a.dll.
        For Each file In source.GetFiles("*", SearchOption.AllDirectories)
            Dim destination As New FileInfo(Path.Combine(target.FullName, Path.GetRelativePath(source.FullName, file.FullName)))
            ' Each file's folder is created on the spot, because GetFiles walks all levels and a
            ' file can sit several folders deep.
            destination.Directory.Create()
            file.CopyTo(destination.FullName, True)
        Next
    End Sub
End Class

''' <summary>Writes the version into every project of the release.</summary>
Public Class SquirrelVersionAction
    Inherits DeployAction

    Private ReadOnly Action As IReleaseProjectAction
    Private ReadOnly Version As Version

    Public Sub New(action As IReleaseProjectAction, version As Version)
        Me.Action = action
        Me.Version = version
    End Sub

    Protected Overrides Sub InvokeDeploy(engine As EngineContext)
        ' Every project of the release gets the same version.
        For Each project In Action.AllProjects
            project.SetVersion(Version)
        Next
    End Sub

    Public Overrides ReadOnly Property ShortDescription As String
        Get
            Return $"Version {Version}"
        End Get
    End Property
End Class

''' <summary>Builds a project (Release) into its BuildDirectory with MSBuild (or dotnet build when no MSBuild is set).</summary>
Public Class MsBuildAction
    Inherits ReleaseToolAction

    Private ReadOnly Project As VisualStudioProject
    Private ReadOnly Architecture32 As Boolean

    Public Sub New(project As VisualStudioProject, architecture32 As Boolean)
        Me.Project = project
        Me.Architecture32 = architecture32
    End Sub

    ''' <summary>The assembly the build makes.</summary>
    Public ReadOnly Property Output As FileInfo
        Get
            ' The path is taken from the project, so it can be known before the build runs.
            Return Project.AssembyFileInfo
        End Get
    End Property

    Protected Overrides Sub InvokeDeploy(engine As EngineContext)
        ' OutDir is given a trailing directory separator, which MSBuild expects for that property.
        Dim args = {Project.File.FullName, "/t:Rebuild", "/p:Configuration=Release",
                    $"/p:PlatformTarget={If(Architecture32, "x86", "x64")}", $"/p:OutDir={Project.BuildDirectory.FullName}{Path.DirectorySeparatorChar}"}
        Dim msbuild = DeployEnvironment.Msbuild
        ' Without MSBuild, the same arguments go to dotnet with build in front, as in dotnet build
        ' <project> /t:Rebuild /p:Configuration=Release and so on.
        If msbuild Is Nothing Then
            RunTool(DeployEnvironment.Dotnet, engine, {"build"}.Concat(args).ToArray)
        Else
            RunTool(msbuild, engine, args)
        End If
    End Sub

    Public Overrides ReadOnly Property ShortDescription As String
        Get
            Return $"Build {Project.Name}"
        End Get
    End Property
End Class

''' <summary>Signs a file with the certificate of that name (signtool).</summary>
Public Class SignAction
    Inherits ReleaseToolAction

    Private ReadOnly File As FileInfo
    Private ReadOnly CertificateName As String

    Public Sub New(file As FileInfo, certificateName As String)
        Me.File = file
        Me.CertificateName = certificateName
    End Sub

    Protected Overrides Sub InvokeDeploy(engine As EngineContext)
        ' The /n switch picks the certificate by subject name, and /fd SHA256 sets the file digest
        ' algorithm.
        RunTool(DeployEnvironment.Signtool, engine, "sign", "/n", CertificateName, "/fd", "SHA256", File.FullName)
    End Sub

    Public Overrides ReadOnly Property ShortDescription As String
        Get
            Return $"Sign {File.Name}"
        End Get
    End Property
End Class

''' <summary>
''' Gathers what the package holds into the combine directory: the build output, the additional
''' project's build (ServerSourceDirectory) and, for a .NET tool, its DotnetToolSettings.xml.
''' </summary>
Public Class SquirrelCombineAction
    Inherits ReleaseToolAction

    Private ReadOnly Action As IReleaseProjectAction
    Private ReadOnly SourceDirectory As DirectoryInfo
    Private ReadOnly CombineDirectory As DirectoryInfo
    Public Property ServerSourceDirectory As DirectoryInfo

    Public Sub New(action As IReleaseProjectAction, sourceDirectory As DirectoryInfo, combineDirectory As DirectoryInfo)
        Me.Action = action
        Me.SourceDirectory = sourceDirectory
        Me.CombineDirectory = combineDirectory
    End Sub

    Protected Overrides Sub InvokeDeploy(engine As EngineContext)
        ' The source is copied first, so a file at the same relative path in ServerSourceDirectory
        ' overwrites it.
        CopyDirectory(SourceDirectory, CombineDirectory)
        If ServerSourceDirectory IsNot Nothing Then CopyDirectory(ServerSourceDirectory, CombineDirectory)
        ' When DotNetCliTool returns Nothing, the ?. skips the save and no DotnetToolSettings.xml
        ' is written.
        Action.DotNetCliTool?.Save(Path.Combine(CombineDirectory.FullName, "DotnetToolSettings.xml"))
    End Sub

    Public Overrides ReadOnly Property ShortDescription As String
        Get
            Return $"Combine {CombineDirectory.FullName}"
        End Get
    End Property
End Class

''' <summary>Writes the .nuspec of the release and packs it (nuget pack) next to it.</summary>
Public Class SquirrelNugetAction
    Inherits ReleaseToolAction

    Private ReadOnly Action As IReleaseProjectAction

    Public Sub New(action As IReleaseProjectAction)
        Me.Action = action
    End Sub

    Protected Overrides Sub InvokeDeploy(engine As EngineContext)
        ' The folder is created before the spec is saved into it. nuget pack then writes the
        ' package into the folder of NugetPackage, which SquirrelReleasifyAction reads afterwards.
        Action.NugetSpecFile.Directory.Create()
        Action.NugetSpec.Save(Action.NugetSpecFile.FullName)
        RunTool(DeployEnvironment.Nuget, engine, "pack", Action.NugetSpecFile.FullName, "-OutputDirectory", Action.NugetPackage.Directory.FullName, "-NoPackageAnalysis")
    End Sub

    Public Overrides ReadOnly Property ShortDescription As String
        Get
            Return $"Pack {Action.NugetPackage.Name}"
        End Get
    End Property
End Class

''' <summary>Pushes a package to a NuGet feed.</summary>
Public Class NugetPushAction
    Inherits ReleaseToolAction

    Private ReadOnly Package As FileInfo
    Private ReadOnly Feed As String

    Public Sub New(package As FileInfo, feed As String)
        Me.Package = package
        Me.Feed = feed
    End Sub

    Protected Overrides Sub InvokeDeploy(engine As EngineContext)
        RunTool(DeployEnvironment.Nuget, engine, "push", Package.FullName, "-Source", Feed)
    End Sub

    Public Overrides ReadOnly Property ShortDescription As String
        Get
            Return $"Push {Package.Name} to {Feed}"
        End Get
    End Property
End Class

''' <summary>
''' Makes the Squirrel packages of the release (Squirrel --releasify) in the releasify directory:
''' full and delta packages, RELEASES and the setup, named SetupName.
''' </summary>
Public Class SquirrelReleasifyAction
    Inherits ReleaseToolAction

    Private ReadOnly Action As ReleaseProjectAction

    Public Sub New(action As ReleaseProjectAction)
        Me.Action = action
    End Sub

    Public ReadOnly Property FullFile As FileInfo
        Get
            ' These paths are built from NugetID and Version3 in the releasify directory. For
            ' NugetID App they are App-<Version3>-full.nupkg and App-<Version3>-delta.nupkg.
            Return New FileInfo(Path.Combine(Action.ReleasifyDirectory.FullName, $"{Action.NugetID}-{Action.Version.Version3}-full.nupkg"))
        End Get
    End Property

    Public ReadOnly Property DeltaFile As FileInfo
        Get
            Return New FileInfo(Path.Combine(Action.ReleasifyDirectory.FullName, $"{Action.NugetID}-{Action.Version.Version3}-delta.nupkg"))
        End Get
    End Property

    Public ReadOnly Property ReleasesFile As FileInfo
        Get
            Return New FileInfo(Path.Combine(Action.ReleasifyDirectory.FullName, "RELEASES"))
        End Get
    End Property

    Public ReadOnly Property SetupFile As FileInfo
        Get
            Return New FileInfo(Path.Combine(Action.ReleasifyDirectory.FullName, Action.SetupName))
        End Get
    End Property

    Protected Overrides Sub InvokeDeploy(engine As EngineContext)
        ' The --no-msi switch stops Squirrel from producing an MSI of its own; CreateMsiAction
        ' builds the MSI instead.
        RunTool(DeployEnvironment.Squirrel, engine, "--releasify", Action.NugetPackage.FullName, "--releaseDir", Action.ReleasifyDirectory.FullName, "--no-msi")
        Dim setup As New FileInfo(Path.Combine(Action.ReleasifyDirectory.FullName, "Setup.exe"))
        ' Squirrel's Setup.exe is renamed to SetupName, replacing any earlier file of that name.
        ' If no Setup.exe was made, nothing is moved.
        If setup.Exists Then setup.MoveTo(SetupFile.FullName, True)
    End Sub

    Public Overrides ReadOnly Property ShortDescription As String
        Get
            Return $"Releasify {Action.NugetPackage.Name}"
        End Get
    End Property
End Class

''' <summary>Copies a local file.</summary>
Public Class CopyAction
    Inherits DeployAction

    Private ReadOnly Source As FileInfo
    Private ReadOnly Target As FileInfo

    Public Sub New(source As FileInfo, target As FileInfo)
        Me.Source = source
        Me.Target = target
    End Sub

    Protected Overrides Sub InvokeDeploy(engine As EngineContext)
        Target.Directory.Create()
        ' The target folder is created first, and an existing target file is overwritten.
        Source.CopyTo(Target.FullName, True)
    End Sub

    Public Overrides ReadOnly Property ShortDescription As String
        Get
            Return $"Copy {Source.Name} to {Target.FullName}"
        End Get
    End Property
End Class

''' <summary>Uploads a local file into an S3 folder, under its own name.</summary>
Public Class SquirrelUploadS3Action
    Inherits DeployAction

    Private ReadOnly File As FileInfo
    Public ReadOnly Property DestinationLocation As AmazonS3FileLocation
    ''' <summary>A file that is not there is skipped instead of failing.</summary>
    Public Property OnlyIfExists As Boolean

    Public Sub New(directory As AmazonS3DirectoryLocation, file As FileInfo)
        Me.File = file
        ' The destination is fixed at construction from the file's name, so the file only has to
        ' exist when InvokeDeploy runs.
        Me.DestinationLocation = CType(directory.CombineFile(file.Name), AmazonS3FileLocation)
    End Sub

    Protected Overrides Sub InvokeDeploy(engine As EngineContext)
        ' With OnlyIfExists set, a missing file ends the step without an upload; otherwise
        ' OpenRead throws.
        If OnlyIfExists AndAlso Not File.Exists Then Return
        Using stream = File.OpenRead
            DestinationLocation.WriteStream(stream)
        End Using
    End Sub

    Public Overrides ReadOnly Property ShortDescription As String
        Get
            Return $"Upload {File.Name} to {DestinationLocation.Localizator}"
        End Get
    End Property
End Class

''' <summary>Copies an object to another key of the same bucket.</summary>
Public Class CopyFileFromS3ToS3Action
    Inherits DeployAction

    Public Property Bucket As AmazonS3Bucket
    Public Property SourcePath As String
    Public Property TargetPath As String

    Protected Overrides Sub InvokeDeploy(engine As EngineContext)
        Dim client As New AmazonClient
        ' For a generic S3-compatible service, the client is pointed at the bucket's own URL
        ' before the copy.
        If Bucket.IsGenericS3Service Then client.UrlService = Bucket.UrlService
        ' Source and destination are in the same bucket, and the call blocks until the copy
        ' request completes.
        client.S3.Client.CopyObjectAsync(New CopyObjectRequest With {
            .SourceBucket = Bucket.BucketName, .SourceKey = SourcePath,
            .DestinationBucket = Bucket.BucketName, .DestinationKey = TargetPath}).GetAwaiter.GetResult()
    End Sub

    Public Overrides ReadOnly Property ShortDescription As String
        Get
            ' The ?. lets the description be built before Bucket is set.
            Return $"Copy s3://{Bucket?.BucketName}/{SourcePath} to {TargetPath}"
        End Get
    End Property
End Class

''' <summary>Tags the repository's head with the version, and pushes the tag when the branch has a remote.</summary>
Public Class CreateGitVersionTagAction
    Inherits DeployAction

    Private ReadOnly Directory As DirectoryInfo
    Private ReadOnly TagName As String

    Public Sub New(gitDirectory As DirectoryInfo, tagName As String)
        Me.Directory = gitDirectory
        Me.TagName = tagName
    End Sub

    Protected Overrides Sub InvokeDeploy(engine As EngineContext)
        Dim git As New GitDirectory(Directory)
        Dim tag = git.ApplyGitTag(TagName)
        ' The tag is made locally in every case. It is pushed only when the repository reports a
        ' remote, using the GitHub token of the common configuration.
        If git.RemoteName IsNot Nothing Then git.PushTag(tag, CType(Config.Common.GitHubToken, GitHubCredentials))
    End Sub

    Public Overrides ReadOnly Property ShortDescription As String
        Get
            Return $"Git tag {TagName}"
        End Get
    End Property
End Class
