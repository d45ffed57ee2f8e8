' Reads and edits the metadata of a Visual Studio project file by querying its XML on demand. The
' project type is chosen from the root's sdk attribute and the TargetFramework value, and it
' decides where each value comes from. Old-style .NET Framework projects delegate to a
' VisualStudioAssembly built from the project directory, while SDK-style projects read and write
' elements of the PropertyGroup. Apart from the assembly helper and the Sdk value fixed in the
' constructor, nothing is cached: each getter re-reads the file and each write saves the whole
' document. Project references are resolved into new instances, which AllReferences walks
' recursively and Info summarises as text.
Imports System.IO
Imports System.Xml.Linq
Imports Sydadex.Sql
Imports ValmeZo
Public Class VisualStudioProject

    Public ReadOnly Property File As FileInfo
    Public ReadOnly Property VisualStudioAssembly As VisualStudioAssembly
    Public ReadOnly Property Sdk As String
    ''' <summary>
    ''' MSBuild 2003 namespace that old-style project files declare as their default; SetProperty
    ''' puts new elements in it for .NET Framework projects so they match their siblings, while
    ''' SDK-style files use no namespace.
    ''' </summary>
    Private Ns As XNamespace = "http://schemas.microsoft.com/developer/msbuild/2003"

    Public Sub New(fi As FileInfo)
        Me.File = fi
        ' Evaluating ProjectType here already reads the file; VisualStudioAssembly is created only
        ' for .NET Framework projects and stays Nothing otherwise, which is why getters check
        ' IsNetFramework before touching it.
        If File.Exists AndAlso ProjectType = ProjectType.NetFramework Then VisualStudioAssembly = New VisualStudioAssembly(File.Directory)
        ' If the file cannot be read, the null-conditional leaves Sdk as Nothing instead of
        ' throwing.
        Sdk = File.TryReadXmlDocument()?.Root.GetAttribute("sdk")
    End Sub
    Public ReadOnly Property Directory As DirectoryInfo
        Get
            Return File.Directory
        End Get
    End Property
    Public ReadOnly Property Name As String
        Get
            Return File.NameWithoutExtension
        End Get
    End Property
    Private ReadOnly Property Properties As XElement
        Get
            ' Re-reads and parses the file on every access, so a value written by SetProperty is
            ' seen by the next getter; a failed read yields Nothing.
            Dim psr = File.TryReadXmlDocument()?.Root.GetChild("PropertyGroup")
            Return psr
        End Get
    End Property
    Public ReadOnly Property Product As String
        Get
            If IsNetFramework Then Return VisualStudioAssembly.AssemblyProduct
            Return Properties.GetChildValue("Product")
        End Get
    End Property
    Public ReadOnly Property Title As String
        Get
            If IsNetFramework Then Return VisualStudioAssembly.Title
            Return Product
        End Get
    End Property
    Public ReadOnly Property ProjectType As ProjectType
        Get
            ' Checked in order: no PropertyGroup gives None; a root without an sdk attribute is
            ' treated as .NET Framework whatever TargetFramework says; only then is the target
            ' moniker mapped.
            If Properties Is Nothing Then Return ProjectType.None
            Dim tf = Properties.GetChildValue("TargetFramework")
            If Not (File.ReadXDocument?.Root).HasAttribute("sdk") Then Return DralaZa.ProjectType.NetFramework
            ' Only the listed monikers are recognised; net6.0 gives NetCore and netstandard2.1
            ' gives NetStandard, while net7.0, or a project with no single TargetFramework
            ' element, falls to None.
            Select Case tf
                Case "netstandard2.0" : Return DralaZa.ProjectType.NetStandard
                Case "netstandard2.1" : Return DralaZa.ProjectType.NetStandard
                Case "netcoreapp3.1" : Return DralaZa.ProjectType.NetCore
                Case "net5.0" : Return DralaZa.ProjectType.NetCore
                Case "net6.0" : Return DralaZa.ProjectType.NetCore
                Case "net6.0-windows" : Return DralaZa.ProjectType.NetCore
                Case "net6.0-windows7.0" : Return DralaZa.ProjectType.NetCore
                Case Else : Return DralaZa.ProjectType.None
            End Select
        End Get
    End Property
    Public ReadOnly Property Company As String
        Get
            If IsNetFramework Then Return VisualStudioAssembly.Company
            Return Properties.GetChildValue("Company")
        End Get
    End Property

    Public Property Copyright As String
        Get
            If IsNetFramework Then Return VisualStudioAssembly.AssemblyCopyright
            Return Properties.GetChildValue("Copyright")
        End Get
        Set(value As String)
            If IsNetFramework Then VisualStudioAssembly.AssemblyCopyright = value : Exit Property
            SetProperty("Copyright", value)
        End Set
    End Property
    Public Property PackageId As String
        Get
            ' Framework projects have no PackageId element, so the assembly name is returned, and
            ' setting a value is ignored.
            If IsNetFramework Then Return AssemblyName
            Return Properties.GetChildValue("PackageId")
        End Get
        Set(value As String)
            If IsNetFramework Then Exit Property
            SetProperty("PackageId", value)
        End Set
    End Property
    Public Property Authors As String
        Get
            ' For framework projects Company is reported as the authors, and writes are ignored.
            If IsNetFramework Then Return Company
            Return Properties.GetChildValue("Authors")
        End Get
        Set(value As String)
            If IsNetFramework Then Exit Property
            SetProperty("Authors", value)
        End Set
    End Property

    Public ReadOnly Property Trademark As String
        Get
            If IsNetFramework Then Return VisualStudioAssembly.Trademark
            ' Trademark exists only for framework projects; SDK-style projects give Nothing.
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property Description As String
        Get
            If IsNetFramework Then Return VisualStudioAssembly.AssemblyDescription
            Return Properties.GetChildValue("Description")
        End Get
    End Property

    Public ReadOnly Property PackageReleaseNotes As String
        Get
            Return Properties.GetChildValue("PackageReleaseNotes")
        End Get
    End Property
    Public ReadOnly Property PackageLicenseExpression As String
        Get
            Return Properties.GetChildValue("PackageLicenseExpression")
        End Get
    End Property
    Public ReadOnly Property PackageProjectUrl As String
        Get
            Return Properties.GetChildValue("PackageProjectUrl")
        End Get
    End Property
    Public ReadOnly Property RepositoryUrl As String
        Get
            Return Properties.GetChildValue("RepositoryUrl")
        End Get
    End Property
    Public ReadOnly Property RepositoryType As String
        Get
            Return Properties.GetChildValue("RepositoryType")
        End Get
    End Property
    Public ReadOnly Property PackageIcon As String
        Get
            Return Properties.GetChildValue("PackageIcon")
        End Get
    End Property
    Public ReadOnly Property AssemblyVersion As Version
        Get
            If IsNetFramework Then Return VisualStudioAssembly.AssemblyVersion
            ' The element text is converted to a Version; Properties is null-checked here, so an
            ' unreadable file gives Nothing.
            Return Properties?.GetChildValue("AssemblyVersion").ConvertTo(Of Version)()
        End Get
    End Property
    Public ReadOnly Property FileVersion As Version
        Get
            If IsNetFramework Then Return VisualStudioAssembly.AssemblyFileVersion
            Return Properties?.GetChildValue("FileVersion").ConvertTo(Of Version)()
        End Get
    End Property
    Public ReadOnly Property ProductVersion As String
        Get
            ' The informational version is parsed as a Version; if that gives Nothing the file
            ' version is used instead, and the result is returned as text, while SDK projects
            ' return the raw Version element.
            If IsNetFramework Then Return VisualStudioAssembly.AssemblyInformationalVersion.TryToVersion.IfIsNull(FileVersion)?.ToString
            Return Properties?.GetChildValue("Version")
        End Get
    End Property
    Public Sub SetProperty(name As String, value As String)
        ' Each call loads a fresh document through Properties, edits it and saves the whole file,
        ' so SetVersion's three calls mean three reads and three saves.
        Dim props = Properties
        ' An existing element is overwritten; a missing one is appended to the PropertyGroup, in
        ' the MSBuild namespace for framework projects.
        Dim p = props.GetChild(name)
        If p Is Nothing Then
            If IsNetFramework Then
                p = props.AddElement(Ns + name)
            Else
                p = props.AddElement(name)
            End If
        End If
        p.Value = value
        props.Document.Save(File)
    End Sub
    Public ReadOnly Property ApplicationIcon As String
        Get
            Return Properties?.GetChildValue("ApplicationIcon")
        End Get
    End Property
    Public ReadOnly Property AssemblyName As String
        Get
            Return Properties?.GetChildValue("AssemblyName")
        End Get
    End Property
    Public ReadOnly Property RootNamespace As String
        Get
            Return Properties?.GetChildValue("RootNamespace")
        End Get
    End Property
    Public ReadOnly Property IsTest As Boolean
        Get
            ' Uses Or, so PackageReferences is read even when TestProjectType already matches.
            Return TestProjectType = "UnitTest" Or PackageReferences.Contains("MSTest.TestFramework")
        End Get
    End Property
    Public ReadOnly Property OutputType As String
        Get
            Return Properties.GetChildValue("OutputType")
        End Get
    End Property
    Public ReadOnly Property TestProjectType As String
        Get
            Return Properties.GetChildValue("TestProjectType")
        End Get
    End Property
    Public ReadOnly Property IsExecutable As Boolean
        Get
            Dim ot = Properties.GetChildValue("OutputType")
            ' Example: OutputType "WinExe" or "Exe" gives True; "Library" gives False.
            Return OutputType.IsIn({"WinExe", "Exe"})
        End Get
    End Property
    Public ReadOnly Property IsNetStandard As Boolean
        Get
            Return ProjectType = ProjectType.NetStandard
        End Get
    End Property
    Public ReadOnly Property IsNetCore As Boolean
        Get
            Return ProjectType = ProjectType.NetCore
        End Get
    End Property
    Public ReadOnly Property IsNetFramework As Boolean
        Get
            Return ProjectType = ProjectType.NetFramework
        End Get
    End Property
    Public Sub SetVersion(version As String)
        SetVersion(version.ConvertTo(Of Version))
    End Sub
    Public Sub SetVersion(version As Version)
        ' Nothing is rejected with an exception before anything is written.
        If version Is Nothing Then Throw New NotImplementedException
        If IsNetFramework Then
            ' Framework projects store all three versions as assembly attributes; the
            ' informational version gets the plain Version text.
            VisualStudioAssembly.AssemblyFileVersion = version
            VisualStudioAssembly.AssemblyVersion = version
            VisualStudioAssembly.AssemblyInformationalVersion = version.ToString
        Else
            ' SDK-style projects write the same DisplayString to FileVersion, AssemblyVersion and
            ' Version.
            Dim v = version.DisplayString
            SetProperty("FileVersion", v)
            SetProperty("AssemblyVersion", v)
            SetProperty("Version", v)
        End If
    End Sub
    Public Function AssembyFileName() As String
        Dim name = AssemblyName
        ' Without an AssemblyName element there is no file name to build, so this throws naming
        ' the project file.
        If name Is Nothing Then Throw New SydadexException(String.Format(Language.Literals.CouldNotDetermineTheAssemblyNameParameterBetweenParentheses, File.ToString))
        ' Example: AssemblyName "Tools" with OutputType "Exe" gives "Tools.exe"; any
        ' non-executable output type gives "Tools.dll".
        Dim ext = If(IsExecutable, "exe", "dll")
        Return String.Format("{0}.{1}", name, ext)
    End Function
    Public Function AssembyFileInfo() As FileInfo
        ' Combines the file name with the fixed deploy folder under the project's bin directory.
        Return BuildDirectory.Combine(AssembyFileName)
    End Function
    Public ReadOnly Property BuildDirectory As DirectoryInfo
        Get
            Return File.Directory.CombineDirectory("bin\SydadexDeploy")
        End Get
    End Property
    Public ReadOnly Property AllReferences As IEnumerable(Of VisualStudioProject)
        Get
            Dim l As New List(Of VisualStudioProject)
            ' The Select is deferred, so each Contains call re-scans the list as it is at that
            ' moment; this is what keeps one entry per AssemblyName.
            Dim padres = l.Select(Function(i) i.AssemblyName)
            ' Walks depth-first: each direct reference is added, then its own AllReferences.
            ' Example: if A references B and C and B references C, B is added, then C via B, and
            ' the direct C is skipped, giving B, C.
            For Each v In ProjectReference
                If Not padres.Contains(v.AssemblyName) Then l.Add(v)
                For Each q In v.AllReferences
                    If Not padres.Contains(q.AssemblyName) Then l.Add(q)
                Next
            Next
            ' The output is sorted by AssemblyName, whatever the discovery order.
            Return l.OrderBy(Function(v) v.AssemblyName)
        End Get
    End Property

    Public ReadOnly Property ToolsVersion As String
        Get
            ' Reads the root's ToolsVersion attribute, which old-style project files carry.
            Return File.ToXDocument.Root.GetAttributeValue("ToolsVersion")
        End Get
    End Property
    Public ReadOnly Property TargetFramework As String
        Get
            ' For framework projects the type's description is joined by a space with
            ' TargetFrameworkVersion, such as "v4.7.2".
            If IsNetFramework Then Return ProjectType.DescriptionAttribute & " " & Properties.GetChildValue("TargetFrameworkVersion")
            Return Properties.GetChildValue("TargetFramework")
        End Get
    End Property
    Public ReadOnly Property MainColor As System.Drawing.Color?
        Get
            ' Null-conditional because VisualStudioAssembly exists only for framework projects;
            ' other types give Nothing.
            Return VisualStudioAssembly?.MainColor
        End Get
    End Property

    Public ReadOnly Property Info As String
        Get
            Dim sb As New System.Text.StringBuilder
            sb.AppendLine(Name.Underlined)
            sb.AppendLine(String.Format("Directory: {0}", File.Directory.Name))
            sb.AppendLine(String.Format("File: {0}", File.Name))
            sb.AppendLine(String.Format("Target: {0}", TargetFramework))
            sb.AppendLine(String.Format("OutputType: {0}", OutputType))
            If TestProjectType IsNot Nothing Then
                sb.AppendLine(String.Format("TestProjectType: {0}", TestProjectType))
            End If
            sb.AppendLine(String.Format("AssemblyName: {0}", AssemblyName))
            sb.AppendLine(String.Format("Product: {0}", Product))
            sb.AppendLine(String.Format("Description: {0}", Description))
            sb.AppendLine(String.Format("Company: {0}", Company))
            sb.AppendLine(String.Format("RootNamespace: {0}", RootNamespace))
            sb.AppendLine(String.Format("Copyright: {0}", Copyright))
            sb.AppendLine(String.Format("ApplicationIcon: {0}", ApplicationIcon))

            sb.AppendLine(String.Format("Type: {0}", ProjectType.DescriptionAttribute))
            sb.AppendLine(String.Format("RootNamespace: {0}", RootNamespace))

            sb.AppendLine("References:")
            ' Lists every transitive reference; AssembyFileName throws for a reference without an
            ' AssemblyName, so one such project makes the whole text fail.
            For Each proj In AllReferences
                sb.AppendLine(String.Format("{0} ({1})", proj.AssembyFileName, proj.ProjectType.DescriptionAttribute).Tabulado)
            Next
            sb.AppendLine()
            Return sb.ToString
        End Get
    End Property
    Public ReadOnly Property PackageReferences() As IEnumerable(Of String)
        Get
            ' The PropertyGroup's parent is the project root, so PackageReference items are found
            ' anywhere below it; the Include names come back sorted as a materialised list.
            Return Properties.Parent.DescendantsNamed("PackageReference").Select(Function(e) e.GetAttribute("Include")).Ordered.ToList
        End Get
    End Property
    Public ReadOnly Property IsOfficialProject As Boolean
        Get
            ' All four conditions must hold: the fixed company name, a file name not starting with
            ' Demo or Dummy, and a containing folder that is not an output folder such as bin or
            ' Release.
            Return Company = "Sydadex Business Intelligence" And Not File.Name.StartsWith("Demo") And Not File.Name.StartsWith("Dummy") And Not File.Directory.Name.IsIn({"Debug", "bin", "Release", "Build"})
        End Get
    End Property
    Public ReadOnly Property IsWebProject As Boolean
        Get
            ' Web projects are recognised only by this exact Sdk attribute value.
            Return Sdk = "Microsoft.NET.Sdk.Web"
        End Get
    End Property
    Public ReadOnly Iterator Property ProjectReference() As IEnumerable(Of VisualStudioProject)
        Get
            ' Include paths are collected and sorted before any project is opened, so references
            ' are produced in alphabetical path order.
            Dim l = File.ToXDocument.SelectNodes("ProjectReference").Select(Function(n) New With {n, .name = n.Attribute("Include").Value}).OrderBy(Function(b) b.name).Select(Function(b) b.name).ToList
            For Each v In l
                ' Include paths are resolved relative to this project's directory.
                Dim fi = File.Directory.Combine(v)
                ' The iterator is lazy: a missing file throws only when enumeration reaches it,
                ' after earlier references have already been yielded.
                If Not fi.Exists Then Throw New SydadexException(String.Format(Language.Literals.NotExistsColonParameter, fi.ToString))
                ' A new instance, with a fresh read of its file, is made on every enumeration.
                Dim p As New VisualStudioProject(fi)
                Yield p
            Next
        End Get
    End Property
End Class
