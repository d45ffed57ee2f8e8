' Reads and edits the assembly attributes kept as text in a project's AssemblyInfo file, which the
' constructor finds once. Every getter rereads the whole file and takes the first attribute that a
' case-insensitive regex matches. Every setter rereads the file, then either rewrites the first
' match's value or appends a new attribute line in the file's language, and writes the file back.
' Nothing is cached, so edits made outside this class show up on the next read.
Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>
''' The assembly attributes of an old-style project (My Project\AssemblyInfo.vb or
''' Properties\AssemblyInfo.cs): each read from, and written back into, that file.
''' </summary>
Public Class VisualStudioAssembly

    Public ReadOnly Property File As FileInfo

    Public Sub New(projectDirectory As DirectoryInfo)
        ' The Visual Basic path is tried first, so when both files exist AssemblyInfo.vb is the
        ' one used.
        File = {Path.Combine(projectDirectory.FullName, "My Project", "AssemblyInfo.vb"),
                Path.Combine(projectDirectory.FullName, "Properties", "AssemblyInfo.cs")}.
               Select(Function(p) New FileInfo(p)).FirstOrDefault(Function(f) f.Exists)
        ' This overload of FileNotFoundException takes a message and then a file name, so the
        ' message is "AssemblyInfo" and FileName holds the project folder.
        If File Is Nothing Then Throw New FileNotFoundException("AssemblyInfo", projectDirectory.FullName)
    End Sub

    ''' <summary>Matches &lt;Assembly: Name("value")&gt; and [assembly: Name("value")].</summary>
    Private Shared Function AttributePattern(name As String) As Regex
        ' The name goes into the pattern unescaped and may be followed by an Attribute suffix.
        ' Group 1 runs up to the opening quote, group 2 is the value (no quotes inside it), and
        ' group 3 is the closing quote and bracket. For example, [assembly:
        ' AssemblyTitleAttribute("Tool")] yields Tool.
        Return New Regex($"([<\[]\s*assembly\s*:\s*{name}(?:Attribute)?\s*\(\s*"")([^""]*)(""\s*\)\s*[>\]])", RegexOptions.IgnoreCase)
    End Function

    Private Function GetAttribute(name As String) As String
        Dim m = AttributePattern(name).Match(IO.File.ReadAllText(File.FullName))
        ' Returns Nothing when the attribute is absent. An attribute with empty quotes returns an
        ' empty string, not Nothing.
        Return If(m.Success, m.Groups(2).Value, Nothing)
    End Function

    ''' <summary>Replaces the attribute's value, or adds the attribute when the file has none.</summary>
    Private Sub SetAttribute(name As String, value As String)
        Dim text = IO.File.ReadAllText(File.FullName)
        Dim pattern = AttributePattern(name)
        If pattern.IsMatch(text) Then
            ' Only the first match is replaced. Groups 1 and 3 are kept, so the file's own casing,
            ' spacing and Attribute suffix survive; only the value between the quotes changes.
            text = pattern.Replace(text, Function(m) m.Groups(1).Value & value & m.Groups(3).Value, 1)
        ElseIf File.Extension.Equals(".vb", StringComparison.OrdinalIgnoreCase) Then
            ' The new attribute goes at the end of the file, in Visual Basic syntax for a .vb file
            ' and in C# syntax for anything else.
            text &= $"{Environment.NewLine}<Assembly: {name}(""{value}"")>{Environment.NewLine}"
        Else
            text &= $"{Environment.NewLine}[assembly: {name}(""{value}"")]{Environment.NewLine}"
        End If
        IO.File.WriteAllText(File.FullName, text)
    End Sub

    Private Function GetVersion(name As String) As Version
        Dim value As Version = Nothing
        ' Nothing when the attribute is missing or is not a plain dotted version. For example,
        ' "1.0.*" fails TryParse and gives Nothing.
        Return If(System.Version.TryParse(GetAttribute(name), value), value, Nothing)
    End Function

    Public ReadOnly Property AssemblyProduct As String
        Get
            Return GetAttribute("AssemblyProduct")
        End Get
    End Property

    Public ReadOnly Property Title As String
        Get
            Return GetAttribute("AssemblyTitle")
        End Get
    End Property

    Public ReadOnly Property Company As String
        Get
            Return GetAttribute("AssemblyCompany")
        End Get
    End Property

    Public Property AssemblyCopyright As String
        Get
            Return GetAttribute("AssemblyCopyright")
        End Get
        Set(value As String)
            SetAttribute("AssemblyCopyright", value)
        End Set
    End Property

    Public ReadOnly Property Trademark As String
        Get
            Return GetAttribute("AssemblyTrademark")
        End Get
    End Property

    Public ReadOnly Property AssemblyDescription As String
        Get
            Return GetAttribute("AssemblyDescription")
        End Get
    End Property

    Public Property AssemblyVersion As Version
        Get
            Return GetVersion("AssemblyVersion")
        End Get
        Set(value As Version)
            ' Version.ToString writes only the parts that were set, so New Version(1, 2) is stored
            ' as "1.2".
            SetAttribute("AssemblyVersion", value.ToString)
        End Set
    End Property

    Public Property AssemblyFileVersion As Version
        Get
            Return GetVersion("AssemblyFileVersion")
        End Get
        Set(value As Version)
            SetAttribute("AssemblyFileVersion", value.ToString)
        End Set
    End Property

    ''' <summary>Color of the &lt;Assembly: AssemblyColor("#AARRGGBB" or "#RRGGBB")&gt; attribute.</summary>
    Public ReadOnly Property MainColor As System.Drawing.Color?
        Get
            Dim value = GetAttribute("AssemblyColor")?.TrimStart("#"c)
            If String.IsNullOrEmpty(value) Then Return Nothing
            ' Six hex digits get an opaque alpha: "336699" becomes "FF336699". Convert.ToInt32
            ' reads that as a negative Int32, which FromArgb still splits into A=255, R=0x33,
            ' G=0x66, B=0x99. Values of any other length are passed on unchanged.
            If value.Length = 6 Then value = "FF" & value
            Return System.Drawing.Color.FromArgb(Convert.ToInt32(value, 16))
        End Get
    End Property

    Public Property AssemblyInformationalVersion As String
        Get
            Return GetAttribute("AssemblyInformationalVersion")
        End Get
        Set(value As String)
            SetAttribute("AssemblyInformationalVersion", value)
        End Set
    End Property

End Class
