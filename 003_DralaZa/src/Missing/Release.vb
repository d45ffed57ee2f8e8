Imports System.IO
Imports ValmeZo
Imports Sydadex.Sql

''' <summary>What the release steps read of the release being made (ReleaseProjectAction).</summary>
Public Interface IReleaseProjectAction
    Property UpdateInfo As UpdateInfo
    Property ReleaseMode As ReleaseMode
    Property IsInitialRelease As Boolean
    Property NugetFeed As String
    Property NugetTarget As NugetTarget
    Property NugetTargetPlatform As NugetTargetPlatform
    Property UpgradeCode As String
    Property MachineWideMsi As Boolean
    Property CompanyConfiguration As FileInfo
    Property Keys As List(Of WixRegistryKey)
    Property ReleaseName As String
    Property ReleaseTitle As String
    ReadOnly Property Config As CompanyDeployConfiguration
    Property Version As Version
    ReadOnly Property AssemblyName As String
    ReadOnly Property NugetID As String
    ReadOnly Property Name As String
    ReadOnly Property Description As String
    ReadOnly Property FullDescription As String
    ReadOnly Property CertificateName As String
    Property ProjectFile As FileInfo
    Property AdditionalProjectFile As FileInfo
    Property Project As VisualStudioProject
    ReadOnly Property AdditionalProject As VisualStudioProject
    Property Architecture32 As Boolean
    ReadOnly Property ProjectBuildDirectory As DirectoryInfo
    Function NextVersion() As Version
    ReadOnly Property AllProjects As IEnumerable(Of VisualStudioProject)
    ReadOnly Property NugetSpecFile As FileInfo
    ReadOnly Property NugetPackage As FileInfo
    ReadOnly Property LastReleasedVersion As Version
    ReadOnly Property AmazonDirectoryLocation As AmazonS3DirectoryLocation
    ReadOnly Property UpdatesAmazonLocation As AmazonS3DirectoryLocation
    ReadOnly Property SetupName As String
    ReadOnly Property Info As String
    ReadOnly Property Architecture As Architectures
    Property DocumentExtensions As IEnumerable(Of DocumentExtension)
    Property WixBannerImage As FileInfo
    Property WixDialogImage As FileInfo
    Property ExpirationMonths As Integer
    Property LocalPackagesDirectory As DirectoryInfo
    Function NeutralActionDescription() As String
    Function NugetSpec() As XDocument
    Function DotNetCliTool() As XDocument
End Interface

''' <summary>A deployment as an event of the calendar.</summary>
Public Interface IDeployEvent
    ReadOnly Property EventName As String
    Property ImmediateUpdate As Boolean
End Interface

''' <summary>Framework folder of a NuGet package (lib\&lt;description&gt;\).</summary>
Public Enum NugetTarget
    <Description("net45")> Net45
End Enum

''' <summary>Platform folder of a .NET CLI tool package (tools\&lt;target&gt;\&lt;description&gt;\).</summary>
Public Enum NugetTargetPlatform
    <Description("any")> Any
End Enum

''' <summary>Kind of a Visual Studio project, from its file.</summary>
Public Enum ProjectType
    <Description("None")> None
    <Description(".NET Framework")> NetFramework
    <Description(".NET Standard")> NetStandard
    <Description(".NET Core")> NetCore
End Enum

''' <summary>A registry value the MSI installer writes (CreateMsiAction): Root is HKCU, HKLM, HKCR, HKU or HKMU.</summary>
Public Class WixRegistryKey
    Public Property Root As String = "HKCU"
    Public Property Key As String
    Public Property Name As String
    Public Property Value As String
End Class

''' <summary>A document extension (without the dot) that the MSI installer opens with the program (CreateMsiAction).</summary>
Public Class DocumentExtension
    Public Property Extension As String
    Public Property Description As String
End Class
