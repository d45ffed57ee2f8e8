' Resolves the assembly that stands for the running application and derives facts from it, such as
' name, version, product, colors, file location, runtime environment and release data. Most values
' read straight from Assembly, so its resolution rules affect all of them. Update information
' comes from embedded resources, or, for SDK releases, from a local file in the assembly
' directory. The expiration date can also be overridden by a signed UPDATES file.
Imports Sydadex.Sql
Imports Sydadex.Licence
Imports System.Text

Public MustInherit Class EntryAssembly
    Implements IStatic

    ''' <summary>
    ''' Parsed from the full command line, whose first element is the program path, when the type is
    ''' initialized.
    ''' </summary>
    Private Shared _ConsoleArguments As ConsoleArguments = New ConsoleArguments(Environment.GetCommandLineArgs())
    Private Shared _VersionExpirationDate As Date?
#Region "Ensamblado"

    Private Const SkipExpirationCheckOption As String = "skip-expiration-check"

    Public Shared ReadOnly Property IsWpf As Boolean
        Get
            ' WPF is detected by whether a concrete implementation of IKeyboard can be found.
            Return ConcreteType(GetType(IKeyboard)) IsNot Nothing
        End Get
    End Property
    ''' <summary>
    ''' Prefers an assembly in the current domain that carries the entry-assembly mark, whatever
    ''' IsWpf says. Otherwise, under tests, the executing assembly is used, and in other runs the
    ''' process entry assembly.
    ''' </summary>
    Public Shared ReadOnly Property Assembly As Reflection.Assembly
        Get
            Dim entryAssembly = CurrentDomain.AssemblyWithEntryAssemblyMark
            If entryAssembly IsNot Nothing AndAlso IsWpf = False Then Return entryAssembly
            If entryAssembly IsNot Nothing Then Return entryAssembly
            If CurrentDomain.IsTesting Then Return Reflection.Assembly.GetExecutingAssembly
            Return Reflection.Assembly.GetEntryAssembly()
        End Get
    End Property
    Public Shared ReadOnly Property Name As String
        Get
            Return Assembly?.GetName.Name
        End Get
    End Property
    Public Shared ReadOnly Property IsRunningArchitecture64 As Boolean
        Get
            Return Device.RunningProcessorArchitecture = Architectures.x64
        End Get
    End Property
    Public Shared ReadOnly Property IsRunningArchitecture32 As Boolean
        Get
            Return Device.RunningProcessorArchitecture = Architectures.x32
        End Get
    End Property
    Public Shared ReadOnly Property AssemblyVersion As Version
        Get
            Return Assembly.Version()
        End Get
    End Property
    Public Shared ReadOnly Property CurrentVersion As Version
        Get
            Return Assembly.Version()
        End Get
    End Property
    Public Shared ReadOnly Property Company As String
        Get
            Return Assembly.Company
        End Get
    End Property
    Public Shared ReadOnly Property AssemblyName As String
        Get
            Return Assembly.AssemblyName
        End Get
    End Property
    Public Shared ReadOnly Property IsSydadexMetadata As Boolean
        Get
            Return Name = SydadexProducts.SydadexMetadata.ToString
        End Get
    End Property
    Public Shared ReadOnly Property AssemblyProduct As String
        Get
            Return Assembly.AssemblyProduct()
        End Get
    End Property
    Public Shared ReadOnly Property ShortDescription As String
        Get
            Return $"{AssemblyProduct} {VersionDisplayString}"
        End Get
    End Property
    Public Shared ReadOnly Property LongDescription As String
        Get
            Return $"{ShortDescription} ({Device.RunningProcessorArchitecture.DescriptionAttribute})"
        End Get
    End Property
    Public Shared ReadOnly Property VersionDisplayString As String
        Get
            Return CurrentVersion.DisplayString
        End Get
    End Property
    Public Shared ReadOnly Property IsDevelopment As Boolean
        Get
            Return RuntimeEnvironment = RuntimeEnvironment.Development
        End Get
    End Property
    Public Shared ReadOnly Property IsProduction As Boolean
        Get
            Return RuntimeEnvironment = RuntimeEnvironment.Production
        End Get
    End Property
    Public Shared ReadOnly Property IsWebApplication As Boolean
        Get
            Return CurrentDomain.IsTesting = False AndAlso ConcreteType(GetType(IWebMiddleware)) IsNot Nothing
        End Get
    End Property
    Public Shared ReadOnly Property GitDirectory As IO.DirectoryInfo
        Get
            Return DirectCast(InstanceMemorizer(Of EntryAssembly).GetOnce(Function() File.Directory.GitDirectory, "GitDirectory"), IO.DirectoryInfo)
        End Get
    End Property
    Public Shared ReadOnly Property Directory As IO.DirectoryInfo
        Get
            Return File?.Directory
        End Get
    End Property
    ''' <summary>
    ''' Fetched through GetOnce under the key "File"; Directory, LocalUpdateInfo and the UPDATES
    ''' lookup all derive from it.
    ''' </summary>
    Public Shared ReadOnly Property File As IO.FileInfo
        Get
            Return DirectCast(InstanceMemorizer(Of EntryAssembly).GetOnce(Function() Assembly.Location.ToFileInfo, "File"), IO.FileInfo)
        End Get
    End Property
    ''' <summary>
    ''' True only when the embedded update info names one of the two listed release names; only then
    ''' may local update info replace it.
    ''' </summary>
    Private Shared ReadOnly Property IsSDK As Boolean
        Get
            Return CommonResources.UpdateInfo.ReleaseName.IsIn("SydadexSDK", "DorsaVel")
        End Get
    End Property

    ''' <summary>
    ''' For SDK releases a local update info from the assembly directory wins when present, which
    ''' needs Windows. All others use the embedded CommonResources copy.
    ''' </summary>
    Public Shared ReadOnly Property UpdateInfo As UpdateInfo
        Get
            Return If(IsSDK AndAlso LocalUpdateInfo IsNot Nothing,
                      LocalUpdateInfo,
                      CommonResources.UpdateInfo)
        End Get
    End Property

    Public Shared ReadOnly Property IsSquirrelRelease As Boolean
        Get
            Return ReleaseMode = ReleaseMode.Squirrel
        End Get
    End Property
    Public Shared ReadOnly Property ReleaseMode As ReleaseMode
        Get
            Return UpdateInfo.ReleaseMode
        End Get
    End Property
    Public Shared ReadOnly Property ReleaseName As String
        Get
            Return UpdateInfo.ReleaseName
        End Get
    End Property
    Public Shared ReadOnly Property ToolReleaseName As String
        Get
            Return Assembly.ToolReleaseName
        End Get
    End Property
    Public Shared ReadOnly Property PublicationDate As Date
        Get
            Return UpdateInfo.PublicationDate.TruncateTime
        End Get
    End Property
    Public Shared ReadOnly Property Product As SydadexProducts
        Get
            Return Assembly.Product
        End Get
    End Property
    Public Shared ReadOnly Property MainColor As NamedColor
        Get
            Return Assembly.MainColor
        End Get
    End Property
    ''' <summary>
    ''' Skips dynamic assemblies, which have no file, then sums Length and divides by 1024 twice
    ''' before CInt rounds it. For example, 3,670,016 gives 3.5, which CInt rounds to 4.
    ''' </summary>
    Public Shared Function LoadedAssembliesInfo(assemblies As IEnumerable(Of Reflection.Assembly)) As String
        Dim notDynamic = assemblies.Where(Function(a) Not a.IsDynamic)
        Dim length% = CInt((notDynamic.Select(Function(a) a.Length).Sum / 1024 / 1024))
        Return String.Format(Language.Literals.ParameterLoadedAssembliesParenthesesParameterMb, notDynamic.Count, length)
    End Function
    Public Shared Function LoadedAssembliesInfo() As String
        Return LoadedAssembliesInfo(CurrentDomain.LoadedAssemblies)
    End Function

    ''' <summary>
    ''' Throws only in production, and only when the argument parses as a version strictly greater
    ''' than the current one; a null or unparsable argument is ignored. For example, minimum "2.5"
    ''' against a running 2.4 in production throws with both versions in the message.
    ''' </summary>
    Public Shared Sub CheckSupportedVersion(minimumSupportedVersion As String)
        Dim minSupportedVersion = minimumSupportedVersion?.TryToVersion
        If minSupportedVersion IsNot Nothing AndAlso minSupportedVersion.IsGreaterThan(CurrentVersion) AndAlso IsProduction Then
            Dim message As New StringBuilder()
            message.AppendLine(Language.Literals.ThisVersionOfBellaLinIsTooOldToConnectToThisServer)
            message.AppendLine()
            message.AppendLine($"{Language.Literals.CurrentVersionColon} {CurrentVersion}")
            message.AppendLine($"{Language.Literals.MinimumVersionSupportedColon}: {minSupportedVersion}")
            Throw New Exception(message.ToString)
        End If
    End Sub
    ''' <summary>
    ''' Testing takes precedence; otherwise a zero assembly version marks a development build, and
    ''' any other version marks production.
    ''' </summary>
    Public Shared ReadOnly Property RuntimeEnvironment As RuntimeEnvironment
        Get
            If CurrentDomain.IsTesting Then
                Return Common.RuntimeEnvironment.Test
            End If
            If Assembly.IsZeroVersion Then
                Return Common.RuntimeEnvironment.Development
            End If
            Return Common.RuntimeEnvironment.Production
        End Get
    End Property
    ''' <summary>
    ''' Off Windows this is Nothing, so UpdateInfo falls back to the embedded data.
    ''' </summary>
    Public Shared ReadOnly Property LocalUpdateInfo As UpdateInfo
        Get
            Return If(Device.IsWindows,
                      Directory.UpdateInfo(),
                      Nothing)
        End Get
    End Property

    ''' <summary>
    ''' True when the effective date, possibly taken from the signed UPDATES file, differs from the
    ''' one in UpdateInfo.
    ''' </summary>
    Public Shared ReadOnly Property IsUpdateInfoLocallyModified As Boolean
        Get
            Return VersionExpirationDate <> UpdateInfo.VersionExpirationDate
        End Get
    End Property

    Public Shared ReadOnly Property ImmediateUpdate As Boolean
        Get
            Return UpdateInfo.ImmediateUpdate
        End Get
    End Property
    Public Shared ReadOnly Property VersionExpirationDate As Date
        Get
            ' Cached after the first read, except under tests, where it is recomputed each time.
            ' The UPDATES file next to the assembly is used only if it deserializes, is SQL-signed
            ' and has the same Name as the current update info; otherwise the date from UpdateInfo
            ' applies.
            If _VersionExpirationDate.HasValue = False Or CurrentDomain.IsTesting Then
                Dim infoFile = Directory.Combine("UPDATES")
                Dim infoFileLocal = infoFile.IfExists
                Dim info = infoFileLocal?.TrySydadexDeserialize(Of UpdateInfo)
                Dim currentInfo = Common.EntryAssembly.UpdateInfo
                If info IsNot Nothing AndAlso infoFile.IsSqlSigned AndAlso currentInfo.Name = info.Name Then
                    _VersionExpirationDate = info.VersionExpirationDate
                Else
                    _VersionExpirationDate = currentInfo.VersionExpirationDate
                End If
            End If
            Return _VersionExpirationDate.Value
        End Get
    End Property
    Public Shared ReadOnly Property CurrentVersionIsLastVersionInstalled As Boolean
        Get
            ' Compares the version-named directory with the highest version against the running
            ' version; with no such directory the answer is True.
            Dim currentVer = ApplicationDirectories.LastOrDefault?.TryToVersion
            Return currentVer Is Nothing OrElse currentVer.IsEqualVersion(CurrentVersion)
        End Get
    End Property
    Public Shared ReadOnly Property ApplicationDirectories As IEnumerable(Of IO.DirectoryInfo)
        Get
            ' Keeps only subdirectories of SquirrelRoot whose names parse as versions, ordered
            ' ascending so the last is the newest. A missing root gives an empty sequence.
            Dim directories = (SydadexDirectories.SquirrelRoot?.GetDirectories).EmptyIfNull
            Dim conVersion = directories.Select(Function(d) (d:=d, v:=d.TryToVersion))
            Dim validas = conVersion.Where(Function(a) a.v IsNot Nothing)
            Dim ordenadas = validas.OrderBy(Function(a) a.v)
            Return ordenadas.Select(Function(a) a.d)
        End Get
    End Property
#End Region ' Ensamblado
    Public Shared ReadOnly Property ConsoleArguments As ConsoleArguments
        Get
            Return _ConsoleArguments
        End Get
    End Property
    Public Shared ReadOnly Property SkipExpirationCheck As Boolean
        Get
            Return ConsoleArguments(SkipExpirationCheckOption)
        End Get
    End Property
    Public Shared ReadOnly Property HtmlColor As String
        Get
            ' Used when the assembly has no AssemblyColorAttribute or its color yields no HTML
            ' value.
            Dim defaultColor = "#D24726".NoTranslate
            Dim a = Assembly.CustomAttribute(Of AssemblyColorAttribute)()
            Return (a?.Color.HtmlColor).IfIsNull(defaultColor)
        End Get
    End Property
End Class
