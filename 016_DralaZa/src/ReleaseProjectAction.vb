' Plans and runs the release of a Visual Studio project as a chain of deployment steps, configured
' through the public properties. CreateActions validates the release mode and upgrade code, fills
' in a missing Version, and yields build, signing, Squirrel or MSI packaging, upload, Git tagging
' and publication actions in an order chosen by ReleaseMode. InvokeDeploy checks preconditions,
' deletes stale package files, builds the UpdateInfo record and runs the sub-actions. Most derived
' values (package names, build folders, S3 locations, the Git tag) come from Name, Version and the
' lazily loaded company configuration. Those inputs must be set before any of the paths are read.
Imports System.IO
Imports ValmeZo
Imports Sydadex.Sql
Public Class ReleaseProjectAction
    Inherits DeployAction
    Implements IReleaseProjectAction, IDeployEvent

    ''' <summary>
    ''' InvokeDeploy replaces this with a newly built record on each deploy, before the sub-actions
    ''' run.
    ''' </summary>
    Public Property UpdateInfo As UpdateInfo Implements IReleaseProjectAction.UpdateInfo
    ''' <summary>
    ''' CreateActions rejects None, so a caller must pick WebNuget, Nuget, Squirrel or MSI before
    ''' the action list is built.
    ''' </summary>
    Public Property ReleaseMode As ReleaseMode = ReleaseMode.None Implements IReleaseProjectAction.ReleaseMode
    Public Property IsInitialRelease As Boolean Implements IReleaseProjectAction.IsInitialRelease
    Public Property NugetFeed As String Implements IReleaseProjectAction.NugetFeed
    Public Property NugetTarget As NugetTarget = DralaZa.NugetTarget.Net45 Implements IReleaseProjectAction.NugetTarget
    Public Property NugetTargetPlatform As NugetTargetPlatform Implements IReleaseProjectAction.NugetTargetPlatform
    ''' <summary>
    ''' Required in MSI mode; CreateActions throws when it is Nothing and ReleaseMode is MSI.
    ''' </summary>
    Public Property UpgradeCode As String Implements IReleaseProjectAction.UpgradeCode
    Public Property MachineWideMsi As Boolean = False Implements IReleaseProjectAction.MachineWideMsi
    Public Property CompanyConfiguration As System.IO.FileInfo Implements IReleaseProjectAction.CompanyConfiguration
    Public Property Keys As New List(Of WixRegistryKey) Implements IReleaseProjectAction.Keys
    ''' <summary>
    ''' When set, this becomes Name unchanged. WebNuget mode needs it, because Name throws
    ''' otherwise.
    ''' </summary>
    Public Property ReleaseName As String Implements IReleaseProjectAction.ReleaseName
    Public Property ReleaseTitle As String Implements IReleaseProjectAction.ReleaseTitle

    ''' <summary>
    ''' Cache for Config, filled from CompanyConfiguration on first read. Changing
    ''' CompanyConfiguration afterwards does not reload it.
    ''' </summary>
    Private _config As CompanyDeployConfiguration
    Public ReadOnly Property Config As CompanyDeployConfiguration Implements IReleaseProjectAction.Config
        Get
            If _config Is Nothing Then
                _config = CompanyConfiguration.SydadexDeserialize(Of CompanyDeployConfiguration)
            End If
            Return _config
        End Get
    End Property

    Public ReadOnly Property TargetUri() As Uri
        Get
            Return AmazonDirectoryLocation.AbsoluteUri
        End Get
    End Property

    Public Property Version As Version = Nothing Implements IReleaseProjectAction.Version
    Public ReadOnly Property AssemblyName As String Implements IReleaseProjectAction.AssemblyName
        Get
            Dim tmp = Project.AssemblyName
            ' For example, an assembly named "My.Tool" or "My Tool" is rejected here before it can
            ' reach the package id or command names.
            If tmp.Contains(" ") Or tmp.Contains(".") Then Throw New SydadexException(Language.Literals.TheAssemblyNameCannotContainSpacesNorDots)
            Return tmp
        End Get
    End Property
    Public ReadOnly Property NugetID As String Implements IReleaseProjectAction.NugetID
        Get
            Return Name
        End Get
    End Property

    ''' <summary>
    ''' Name drives the NuGet id, the build folder, the S3 updates path, the spec file name, the
    ''' database lookup and the Git tag. Example: Project.Name "Tool" with MSI mode and
    ''' Architecture32 gives "ToolMSI32".
    ''' </summary>
    Public ReadOnly Property Name As String Implements IReleaseProjectAction.Name
        Get
            If ReleaseName IsNot Nothing Then Return ReleaseName
            If ReleaseMode = Common.ReleaseMode.WebNuget Then
                Throw New NullReferenceException("ReleaseName")
            End If
            Dim tmp = Project.Name
            If ReleaseMode = Common.ReleaseMode.MSI Then
                tmp += ReleaseMode.MSI.ToString
            End If
            If Architecture32 Then
                tmp += "32"
            End If
            Return tmp
        End Get
    End Property

    Public ReadOnly Property Description As String Implements IReleaseProjectAction.Description
        Get
            If ReleaseTitle Is Nothing Then
                Return Project.Description
            Else
                Return ReleaseTitle
            End If
        End Get
    End Property

    Public ReadOnly Property FullDescription As String Implements IReleaseProjectAction.FullDescription
        Get
            ' Branch order matters: a 32-bit Squirrel release gets "(x86)" even if it is also the
            ' SydadexNorteren product, and "(beta)" is used only when neither Squirrel x86 nor MSI
            ' matched.
            If ReleaseMode = Common.ReleaseMode.Squirrel And Architecture32 Then
                Return $"{Description} (x86)"
            ElseIf ReleaseMode = Common.ReleaseMode.MSI Then
                Return $"{Description} (MSI)"
            ElseIf SydadexProduct = SydadexProducts.SydadexNorteren Then
                Return $"{Description} (beta)"
            ElseIf ReleaseMode = Common.ReleaseMode.WebNuget Then
                Return $"{Description} (Nuget)"
            Else
                Return Description
            End If
        End Get
    End Property

    Public ReadOnly Property CertificateName As String Implements IReleaseProjectAction.CertificateName
        Get
            Return Config.CertificateName
        End Get
    End Property

    Private _ProjectFile As FileInfo
    Public Property ProjectFile As FileInfo Implements IReleaseProjectAction.ProjectFile
        Get
            Return _ProjectFile
        End Get
        Set(ByVal value As FileInfo)
            _ProjectFile = value
            ' Assigning ProjectFile also replaces Project, so any Project assigned earlier is
            ' overwritten.
            Project = New VisualStudioProject(value)
        End Set
    End Property

    Public Property AdditionalProjectFile As FileInfo Implements IReleaseProjectAction.AdditionalProjectFile

    Public Property Project As VisualStudioProject Implements IReleaseProjectAction.Project
    Private _AdditionalProject As VisualStudioProject
    Public ReadOnly Property AdditionalProject As VisualStudioProject Implements IReleaseProjectAction.AdditionalProject
        Get
            ' Nothing is cached while AdditionalProjectFile is unset, so a file assigned later is
            ' still picked up. Once created, the project is kept even if the file changes.
            If _AdditionalProject Is Nothing AndAlso AdditionalProjectFile IsNot Nothing Then
                _AdditionalProject = New VisualStudioProject(AdditionalProjectFile)
            End If
            Return _AdditionalProject
        End Get
    End Property

    Public Property Architecture32 As Boolean Implements IReleaseProjectAction.Architecture32

    Public ReadOnly Property ProjectBuildDirectory As DirectoryInfo Implements IReleaseProjectAction.ProjectBuildDirectory
        Get
            ' Each release name gets its own folder under the configured build directory; the
            ' combine and releasify folders and the .nuspec/.nupkg files live inside it.
            Return Config.BuildDirectory.CombineDirectory(Name)
        End Get
    End Property

    ''' <summary>
    ''' Before an upgrade release, a previous version must be found in the database and must differ
    ''' textually from Version. In every mode the NuGet and Squirrel tools and the names and S3
    ''' locations must resolve.
    ''' </summary>
    Private Sub VerifyInitialState(ByVal engine As EngineContext)
        If IsInitialRelease Then
            If LastReleasedVersion IsNot Nothing Then
            End If
        Else
            If LastReleasedVersion Is Nothing Then
                Throw New SydadexException(Language.Literals.CouldNotDetermineTheInitialVersion)
            End If
            ' Version must already be set here, which CreateActions ensures when it fills in
            ' NextVersion.
            If Version.ToString = LastReleasedVersion.ToString Then
                Throw New SydadexException(String.Format(Language.Literals.SomethingIsNotRightParameterBetweenParentheses, Version.ToString))
            End If
        End If
        DeployEnvironment.Nuget.VerifyExistence
        DeployEnvironment.Squirrel.VerifyExistence
        If Name Is Nothing Then Throw New NullReferenceException("Name")
        If Description Is Nothing Then Throw New NullReferenceException("Description")
        If UpdatesAmazonLocation Is Nothing Then Throw New NullReferenceException("UpdatesAmazonLocation")
        If AmazonDirectoryLocation Is Nothing Then Throw New NullReferenceException("AmazonDirectoryLocation")
    End Sub

    Friend Property StartTime As Date
    Friend Property InitialVersion As Version

    Protected Overrides Sub InvokeDeploy(ByVal engine As EngineContext)
        VerifyInitialState(engine)
        StartTime = Date.Now
        ' LastReleasedVersion queries the database on every read, so the pre-release value is
        ' captured once for NeutralActionDescription.
        InitialVersion = LastReleasedVersion
        ' Old combine output, spec and package are removed so files from a previous run are not
        ' packed or pushed again.
        CombineDirectory.DeleteIfExists
        NugetSpecFile.DeleteIfExists
        NugetPackage.DeleteIfExists
        Dim ui = New UpdateInfo
        ui.ReleaseName = Name
        ' For example, with Description "Tool" this reads "Tool " followed by
        ' Version.DisplayString.
        ui.Name = $"{Description} {Version.DisplayString}"
        ui.Version = Version
        ui.PublicationDate = Date.Now
        ui.UpdatesLocation = UpdatesUri?.ToString
        ui.ReleaseMode = ReleaseMode
        ' Expiry is ExpirationMonths (6 by default) after now, passed through Monday.
        ui.VersionExpirationDate = Monday(Date.Now.AddMonths(ExpirationMonths))
        ui.ImmediateUpdate = ImmediateUpdate
        ui.Architecture = If(Architecture32, Architectures.x86, Architectures.x64)
        UpdateInfo = ui
        ' UpdateInfo is assigned before this call, so the sub-actions can read the finished
        ' record.
        SubActions.Execute(engine)
        Logger.WriteSuccess($"{Language.Literals.ReleaseCompletedColon} {Name}")
    End Sub

    Friend ReadOnly Property RemoteReleasesFile As IFileLocation
        Get
            ' The Squirrel RELEASES index file inside the per-release updates folder in S3.
            Return UpdatesAmazonLocation.Combine("RELEASES")
        End Get
    End Property

    Public Function NextVersion() As Version Implements IReleaseProjectAction.NextVersion
        ' A first release gets a version derived from the current date alone; later releases
        ' derive it from the date and the last version in the database.
        If IsInitialRelease Then
            Return Date.Now.Version
        Else
            Return Date.Now.NextVersion(LastReleasedVersion)
        End If
    End Function

    Friend ReadOnly Property CombineDirectory As DirectoryInfo
        Get
            Return ProjectBuildDirectory.CombineDirectory("combine")
        End Get
    End Property

    Friend ReadOnly Property ReleasifyDirectory As DirectoryInfo
        Get
            Return ProjectBuildDirectory.CombineDirectory("releasify")
        End Get
    End Property

    Public ReadOnly Property AllProjects As IEnumerable(Of VisualStudioProject) Implements IReleaseProjectAction.AllProjects
        Get
            Dim ret As New List(Of VisualStudioProject)
            ' This query is deferred, so each Contains re-reads ret and sees items added earlier
            ' in the loop. That is how the same assembly name is kept only once.
            Dim names = (From i In ret Select i.AssemblyName)
            ' SkipNulls drops the additional project when none is configured; references of both
            ' projects are merged.
            For Each i In {Project, AdditionalProject}.SkipNulls
                If Not names.Contains(i.AssemblyName) Then ret.Add(i)
                For Each p In i.AllReferences
                    If Not names.Contains(p.AssemblyName) Then ret.Add(p)
                Next
            Next
            Return ret
        End Get
    End Property

    Public ReadOnly Property NugetSpecFile As FileInfo Implements IReleaseProjectAction.NugetSpecFile
        Get
            ' The spec sits in ProjectBuildDirectory beside the combine folder, e.g.
            ' ProjectBuildDirectory\ToolMSI32.nuspec for Name "ToolMSI32".
            Return CombineDirectory.Parent.Combine(Name & ".nuspec")
        End Get
    End Property

    Public ReadOnly Property NugetPackage As FileInfo Implements IReleaseProjectAction.NugetPackage
        Get
            ' The package name joins Name and Version.Version3 with dots, beside the spec file; it
            ' reads Version, so Version must be set first.
            Return NugetSpecFile.Directory.Combine($"{Name}.{Version.Version3}.nupkg")
        End Get
    End Property

    Public ReadOnly Property LastReleasedVersion As Version Implements IReleaseProjectAction.LastReleasedVersion
        Get
            ' Any lookup failure yields Nothing, which VerifyInitialState treats as no previous
            ' release and NextVersion treats as unusable for an upgrade.
            Try
                Return DeployToLocalPublicAction.GetLastVersionFromDatabase(Name).SystemVersion
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    Public ReadOnly Property AmazonDirectoryLocation() As AmazonS3DirectoryLocation Implements IReleaseProjectAction.AmazonDirectoryLocation
        Get
            ' A new location object is built from the configured bucket on every read.
            Return New AmazonS3DirectoryLocation(Config.AmazonBucket)
        End Get
    End Property

    Public ReadOnly Property UpdatesAmazonLocation() As AmazonS3DirectoryLocation Implements IReleaseProjectAction.UpdatesAmazonLocation
        Get
            ' Updates for each release name go under updates/{Name} in the bucket, e.g.
            ' updates/Tool32.
            Return AmazonDirectoryLocation.CombineDirectory($"updates/{Name}")
        End Get
    End Property

    Public ReadOnly Property UpdatesUri As Uri
        Get
            Return UpdatesAmazonLocation.AbsoluteUri
        End Get
    End Property

    Public ReadOnly Property SetupName As String Implements IReleaseProjectAction.SetupName
        Get
            ' Squirrel setups use Project.Name while MSI files use AssemblyName; both add "32" for
            ' x86, e.g. "SetupTool32-" plus Version3 plus ".exe". Other modes return Nothing.
            Dim architectureSuffix = If(Architecture = Architectures.x86, "32", "")
            If ReleaseMode = ReleaseMode.Squirrel Then
                Return $"Setup{Project.Name}{architectureSuffix}-{Version.Version3}.exe".NoTranslate
            ElseIf ReleaseMode = ReleaseMode.MSI Then
                Return $"{AssemblyName}{architectureSuffix}-{Version.Version3}-full.msi".NoTranslate
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property InvariantSetupUri As Uri
        Get
            ' These names carry no version, so each release overwrites the same public setup URL
            ' through the S3 copy in CreateActions. Squirrel uses Name, which already ends in "32"
            ' for x86 builds, while MSI adds the suffix to Project.Name.
            If ReleaseMode = ReleaseMode.Squirrel Then
                Return TargetUri.CombineUrl($"Setup{Name}.exe")
            ElseIf ReleaseMode = ReleaseMode.MSI Then
                Dim suffix = If(Architecture32, "32", "")
                Return TargetUri.CombineUrl($"{Project.Name}{suffix}.msi")
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property Info As String Implements IReleaseProjectAction.Info
        Get
            Dim itm As New Text.StringBuilder
            ' Human-readable summary of the configuration. A property that throws, such as Name in
            ' WebNuget mode without ReleaseName, propagates from here.
            itm.AppendLine(Name?.Underlined)
            itm.AppendLine($"Target: {Project.TargetFramework}")
            itm.AppendLine($"OutputType: {Project.OutputType}")
            If Project.TestProjectType IsNot Nothing Then itm.AppendLine($"TestProjectType: {Project.TestProjectType}")
            itm.AppendLine($"ReleaseMode: {ReleaseMode}")
            itm.AppendLine($"NugetTarget: {NugetTarget}")
            itm.AppendLine($"AssemblyName: {Project.AssemblyName}")
            itm.AppendLine($"AssemblyVersion: {Project.AssemblyVersion}")
            itm.AppendLine($"ProductVersion: {Project.ProductVersion}")
            itm.AppendLine($"FileVersion: {Project.FileVersion}")
            itm.AppendLine($"RootNamespace: {Project.RootNamespace}")
            itm.AppendLine($"Description: {Description.EnUnaLinea}")
            itm.AppendLine($"FullDescription: {FullDescription}")
            itm.AppendLine($"Product: {Project.Product}")
            itm.AppendLine($"Title: {Project.Title}")
            itm.AppendLine($"Company: {Project.Company}")
            itm.AppendLine($"Copyright: {Project.Copyright}")
            itm.AppendLine($"ApplicationIcon: {Project.ApplicationIcon}")
            itm.AppendLine($"Certificate: {CertificateName}")
            itm.AppendLine($"Setup: {InvariantSetupUri?.ToString()}")
            itm.AppendLine($"Updates: {UpdatesUri.ToString()}")
            itm.AppendLine($"Architecture32: {Architecture32.SydadexSerialize}")
            itm.AppendLine($"ImmediateUpdate: {ImmediateUpdate}")
            itm.AppendLine($"Type: {Project.ProjectType.DescriptionAttribute}")
            If Not Project.MainColor.IsNull Then itm.AppendLine($"MainColor: {Project.MainColor.Value.ToHex}")
            If LocalPackagesDirectory IsNot Nothing Then itm.AppendLine($"LocalPackagesDirectory: {LocalPackagesDirectory}")
            itm.AppendLine("References:")
            For Each i In Project.AllReferences
                ' Each reference is listed with its file name and project type, indented under the
                ' "References:" heading.
                itm.AppendLine($"{i.AssembyFileName} ({i.ProjectType.DescriptionAttribute})".Tabulado)
            Next
            itm.AppendLine()
            Return itm.ToString
        End Get
    End Property

    Public Overrides ReadOnly Property ShortDescription As String
        Get
            Return $"Release {Name} {Version.DisplayString}"
        End Get
    End Property

    Public ReadOnly Property Architecture As Architectures Implements IReleaseProjectAction.Architecture
        Get
            Return If(Architecture32, Architectures.x86, Architectures.x64)
        End Get
    End Property

    Public ReadOnly Property EventName As String Implements IDeployEvent.EventName
        Get
            Return $"{Name} {Version.DisplayString}"
        End Get
    End Property

    Public Property ImmediateUpdate As Boolean Implements IDeployEvent.ImmediateUpdate
    Public Property DocumentExtensions As IEnumerable(Of DocumentExtension) Implements IReleaseProjectAction.DocumentExtensions
    Public Property WixBannerImage As FileInfo Implements IReleaseProjectAction.WixBannerImage
    Public Property WixDialogImage As FileInfo Implements IReleaseProjectAction.WixDialogImage
    Public Property ExpirationMonths As Integer = 6 Implements IReleaseProjectAction.ExpirationMonths
    Public Property LocalPackagesDirectory As DirectoryInfo Implements IReleaseProjectAction.LocalPackagesDirectory

    Public Function NeutralActionDescription() As String Implements IReleaseProjectAction.NeutralActionDescription
        ' Turns the action description into version-independent text: the previous version becomes
        ' X0.X0.X0 and the new one X1.X1.X1 in both formats. InitialVersion is set only by
        ' InvokeDeploy, so this needs a prior deploy.
        Return ActionDescription.Replace(InitialVersion.DisplayString, "X0.X0.X0").
                           Replace(Version.Version3, "X1.X1.X1").
                           Replace(Version.DisplayString, "X1.X1.X1")
    End Function

    ''' <summary>
    ''' Builds the .nuspec document. Metadata comes from the project file and company configuration,
    ''' and a single file entry packs the whole combine folder into the lib or tools target folder.
    ''' </summary>
    Public Function NugetSpec() As XDocument Implements IReleaseProjectAction.NugetSpec
        Dim proj = Project
        Dim dir = CombineDirectory
        If AssemblyName.Contains(" ") Or AssemblyName.Contains(".") Then Throw New SydadexException(Language.Literals.TheAssemblyNameMustNotContainSpacesOrDots)
        Dim document = <package/>
        Dim metadata = document.AddElement(<metadata/>)
        metadata.AddElement("id", NugetID)
        metadata.AddElement("version", Version.Version3)
        metadata.AddElement("authors", proj.Company)
        metadata.AddElement("owners", proj.Company)
        ' An x86 release gets " 32" appended to the package title; x64 leaves it unchanged.
        Dim sr64 = If(Architecture = Architectures.x86, " 32", String.Empty)
        metadata.AddElement("title", Description & sr64)
        metadata.AddElementIfNotNull("description", proj.Description)
        metadata.AddElementIfNotNull("releaseNotes", proj.PackageReleaseNotes)
        metadata.AddElement("copyright", proj.Copyright)
        metadata.AddElementIfNotNull("projectUrl", proj.PackageProjectUrl)
        metadata.AddElement("requireLicenseAcceptance", "true")
        ' When the configured EULA file exists, the license points at that file name inside the
        ' package target folder.
        If Config.NugetEULA.Exists Then
            Dim license = <license type="file"/>
            Dim i As XElement
            i = license
            i.AddText(NugetTargetAtt() & Config.NugetEULA.Name)
            metadata.AddElement(i)
        End If
        metadata.AddElement("summary", Description)
        If Not proj.PackageIcon.IsNullOrEmpty Then metadata.AddElement("icon", NugetTargetAtt() & proj.PackageIcon)
        ' Only executables released in WebNuget mode are marked as DotnetTool packages.
        If proj.IsExecutable And ReleaseMode = ReleaseMode.WebNuget Then
            metadata.AddElement(
                <packageTypes>
                    <packageType name="DotnetTool"/>
                </packageTypes>)
        End If
        If proj.RepositoryUrl IsNot Nothing Then
            Dim repository = metadata.AddElement("repository")
            repository.AddAttribute("type", proj.RepositoryType)
            repository.AddAttribute("url", proj.RepositoryUrl)
        End If

        Dim files = document.AddElement(<files/>)
        Dim file = files.AddElement(<file/>)
        ' The trailing backslash is trimmed so the source pattern is exactly combine\** whatever
        ' form FullName has.
        file.AddAttribute("src", dir.FullName.TrimEnd("\"c) & "\**")
        file.AddAttribute("target", NugetTargetAtt)
        Return document.ToXDocument
    End Function

    Private Function NugetTargetAtt() As String
        ' DotNetCliTool returns a document only in WebNuget mode for executables; those land under
        ' tools\{target}\{platform}\, all others under lib\{target}\.
        If DotNetCliTool() IsNot Nothing Then
            Return $"tools\{NugetTarget.DescriptionAttribute}\{NugetTargetPlatform.DescriptionAttribute}\"
        Else
            Return $"lib\{NugetTarget.DescriptionAttribute}\"
        End If
    End Function

    Public Function DotNetCliTool() As XDocument Implements IReleaseProjectAction.DotNetCliTool
        ' The command name is the assembly name and the entry point its .dll, run through the
        ' dotnet runner.
        If ReleaseMode = Common.ReleaseMode.WebNuget AndAlso Project.IsExecutable Then
            Dim document = <DotNetCliTool Version="1">
                               <Commands>
                                   <Command Name="" EntryPoint="" Runner="dotnet"/>
                               </Commands>
                           </DotNetCliTool>
            With document.GetDescendant("Command")
                .SetAttributeValue("Name", AssemblyName)
                .SetAttributeValue("EntryPoint", $"{AssemblyName}.dll")
            End With
            Return New XDocument(document)
        End If
        Return Nothing
    End Function

    Public ReadOnly Property SydadexProduct As SydadexProducts
        Get
            Dim tmp = Project.Name
            ' The project name is parsed as a product enum. If the parsed value's name does not
            ' match exactly, the function returns Nothing, which VB turns into the enum's zero
            ' value.
            Dim ret = tmp.ToEnum(Of SydadexProducts)
            If ret.ToString <> tmp Then Return Nothing
            Return ret
        End Get
    End Property

    Protected Overrides Iterator Function CreateActions() As IEnumerable(Of EngineAction)
        ' Validation happens before the first Yield, so a bad configuration throws as soon as
        ' enumeration starts.
        If ReleaseMode = ReleaseMode.None Then Throw New SydadexException(Language.Literals.TheReleaseModeHasNotBeenSet)
        If ReleaseMode = ReleaseMode.MSI And UpgradeCode Is Nothing Then Throw New SydadexException(Language.Literals.TheUpgradeCodeHasNotBeenSet)
        ' Version is fixed here, before any action or path that embeds it is created.
        If Version Is Nothing Then Version = NextVersion()
        Yield New SquirrelVersionAction(Me, Version)
        Dim dirs As New List(Of DirectoryInfo)
        Dim item = New MsBuildAction(Project, Architecture32)
        Yield item
        If AdditionalProject IsNot Nothing Then
            Yield New MsBuildAction(AdditionalProject, Architecture32)
        End If
        dirs.Add(Project.BuildDirectory)
        If Project.IsExecutable Then
            ' Only the main project's build output is signed, and only when it is an executable.
            Yield New SignAction(item.Output, CertificateName)
        End If
        Yield New SquirrelVersionAction(Me, New Version(0, 0, 0, 0))
        ' The main build folder is combined into CombineDirectory, with the additional project's
        ' build folder as the server source.
        Dim comb As New SquirrelCombineAction(Me, Project.BuildDirectory, CombineDirectory)
        If AdditionalProject IsNot Nothing Then comb.ServerSourceDirectory = AdditionalProject.BuildDirectory
        Yield comb
        ' The releasify action is created in every mode because its file paths and the database
        ' update use it, but it is yielded (run) only in Squirrel mode.
        Dim releasify = New SquirrelReleasifyAction(Me)
        If ReleaseMode = ReleaseMode.WebNuget Then
            ' WebNuget pushes the package to NugetFeed and records it in the releases list under
            ' the releasify full-file name.
            Dim full = releasify.FullFile
            Yield New SquirrelNugetAction(Me)
            Yield New NugetPushAction(NugetPackage, NugetFeed)
            Yield New SquirrelUploadReleasesAction(Me, NugetPackage, full.Name)
        ElseIf ReleaseMode = ReleaseMode.Nuget Then
            ' Nuget mode copies the package to the releasify full-file path, uploads that copy to
            ' S3 and records it.
            Dim full = releasify.FullFile
            Yield New SquirrelNugetAction(Me)
            Yield New CopyAction(NugetPackage, full)
            Yield New SquirrelUploadS3Action(UpdatesAmazonLocation, full)
            Yield New SquirrelUploadReleasesAction(Me, full)
        ElseIf ReleaseMode = ReleaseMode.Squirrel Then
            Yield New SquirrelNugetAction(Me)
            Yield releasify
            Yield New SquirrelUploadS3Action(UpdatesAmazonLocation, releasify.FullFile)
            ' The delta file is uploaded only if releasify produced one.
            Yield New SquirrelUploadS3Action(UpdatesAmazonLocation, releasify.DeltaFile) With {
                .OnlyIfExists = True
            }
            Yield New SquirrelUploadS3Action(UpdatesAmazonLocation, releasify.ReleasesFile)
            Dim setup = New SquirrelUploadS3Action(UpdatesAmazonLocation, releasify.SetupFile)
            Yield setup
            ' The versioned setup is copied within the bucket to the fixed name from
            ' InvariantSetupUri.
            Yield New CopyFileFromS3ToS3Action With {
                .Bucket = Config.AmazonBucket,
                .SourcePath = setup.DestinationLocation.Path,
                .TargetPath = InvariantSetupUri.GetFilename
            }
        ElseIf ReleaseMode = ReleaseMode.MSI Then
            ' The MSI action is created first so the upload can refer to its MsiFile. The MSI is
            ' signed before upload, then copied to the fixed setup name and recorded.
            Dim wix = New CreateMsiAction(Me)
            Dim au = New SquirrelUploadS3Action(UpdatesAmazonLocation, wix.MsiFile)
            Yield wix
            Yield New SignAction(wix.MsiFile, CertificateName)
            Yield au
            Yield New CopyFileFromS3ToS3Action With {
                .Bucket = Config.AmazonBucket,
                .SourcePath = au.DestinationLocation.Path,
                .TargetPath = InvariantSetupUri.GetFilename
            }
            Yield New SquirrelUploadReleasesAction(Me, wix.MsiFile)
        Else
            ' Any other mode throws during enumeration, before the shared tail actions are
            ' produced.
            Throw New NotImplementedException
        End If
        ' The repository of the project file is tagged Name-DisplayString, e.g. "Tool32-" plus the
        ' display version.
        Yield New CreateGitVersionTagAction(ProjectFile.Directory.GitDirectory, $"{Name}-{Version.DisplayString}")
        Yield New SquirrelUpdateDeploydatabase(Me, releasify)
        ' Finally the release is written to the local public directory, which is then deployed to
        ' Firebase.
        Yield New DeployToLocalPublicAction(Name, Config.LocalPublicDirectory)
        Yield New DeployFirebaseAction(Config.LocalPublicDirectory)
    End Function


End Class
