Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.CompilerServices

''' <summary>The folders the program uses, and the special folders that "{special:name}" paths name.</summary>
Public Module Directories

    Public ReadOnly Property TempDirectory As DirectoryInfo
        Get
            Return New DirectoryInfo(Path.GetTempPath)
        End Get
    End Property

    Public ReadOnly Property MyDocumentsDirectory As DirectoryInfo
        Get
            Return GetSpecialDirectory(Global.Sydadex.Sql.SpecialDirectories.MyDocuments)
        End Get
    End Property

    Private Function FolderOf(folder As Environment.SpecialFolder) As DirectoryInfo
        Dim p = Environment.GetFolderPath(folder)
        Return If(String.IsNullOrEmpty(p), Nothing, New DirectoryInfo(p))
    End Function

    ''' <summary>Data shared by all users of the machine (ProgramData); Nothing where the system has none.</summary>
    Public ReadOnly Property CommonApplicationData As DirectoryInfo
        Get
            Return FolderOf(Environment.SpecialFolder.CommonApplicationData)
        End Get
    End Property

    ''' <summary>The user's roaming application data.</summary>
    Public ReadOnly Property UserApplicationDataDirectory As DirectoryInfo
        Get
            Return FolderOf(Environment.SpecialFolder.ApplicationData)
        End Get
    End Property

    ''' <summary>The user's local application data.</summary>
    Public ReadOnly Property LocalAppDataDirectory As DirectoryInfo
        Get
            Return FolderOf(Environment.SpecialFolder.LocalApplicationData)
        End Get
    End Property

    Public ReadOnly Property ProgramFiles As DirectoryInfo
        Get
            Return FolderOf(Environment.SpecialFolder.ProgramFiles)
        End Get
    End Property

    Public ReadOnly Property ProgramFiles86 As DirectoryInfo
        Get
            Return FolderOf(Environment.SpecialFolder.ProgramFilesX86)
        End Get
    End Property

    ''' <summary>The existing folders of the PATH environment variable, in its order.</summary>
    Public ReadOnly Property DefaultDirectories As IEnumerable(Of DirectoryInfo)
        Get
            Return Environment.GetEnvironmentVariable("PATH").EmptyIfNull.Split(Path.PathSeparator).
                Where(Function(p) p.Trim.Length > 0 AndAlso IO.Directory.Exists(p.Trim)).
                Select(Function(p) New DirectoryInfo(p.Trim)).ToList
        End Get
    End Property

    ''' <summary>The folder a special directory stands for on this machine; Nothing when it has none.</summary>
    Public Function GetSpecialDirectory(special As Global.Sydadex.Sql.SpecialDirectories) As DirectoryInfo
        Dim p As String
        Select Case special
            Case Global.Sydadex.Sql.SpecialDirectories.MyDocuments
                p = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                ' Without a documents folder (a service account, a Linux box) the user's home stands for it.
                If String.IsNullOrEmpty(p) Then p = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
            Case Global.Sydadex.Sql.SpecialDirectories.Temp : p = Path.GetTempPath
            Case Global.Sydadex.Sql.SpecialDirectories.Desktop : p = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            Case Global.Sydadex.Sql.SpecialDirectories.AppData : p = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
            Case Global.Sydadex.Sql.SpecialDirectories.LocalData : p = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
            Case Global.Sydadex.Sql.SpecialDirectories.Dropbox
                Dim home = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
                p = If(home.IsNullOrEmpty, Nothing, Path.Combine(home, "Dropbox"))
                If p IsNot Nothing AndAlso Not IO.Directory.Exists(p) Then p = Nothing
            Case Else : p = Nothing
        End Select
        If p.IsNullOrEmpty Then Return Nothing
        Return New DirectoryInfo(p.TrimEnd(Path.DirectorySeparatorChar))
    End Function

    ''' <summary>The special folders that exist on this machine.</summary>
    Public ReadOnly Property SpecialDirectories As IEnumerable(Of DirectoryInfo)
        Get
            Return CoreModule.GetEnumValues(Of Global.Sydadex.Sql.SpecialDirectories)().Select(Function(s) GetSpecialDirectory(s)).Where(Function(d) d IsNot Nothing).ToList
        End Get
    End Property

End Module

Public Module ScriptFunctions

    ''' <summary>A short random suffix that is valid inside an identifier (letters and digits).</summary>
    Public Function SafeHash() As String
        Return Maths.CreateGuid(8)
    End Function

End Module

''' <summary>Times a piece of work under a name (see LogTime).</summary>
Public Module LogFunctions

    Public Function Log(Of T)(name As String, action As Func(Of T)) As T
        Return LogTime.Log(Of T)(name, action)
    End Function

    Public Function Log(name As String, action As Action) As LogTime
        Return LogTime.Log(name, action)
    End Function

End Module

Public Module ExtensionesDeNullables

    ''' <summary>The value, or True when it has none.</summary>
    <Extension>
    Public Function ByDefaultTrue(value As Boolean?) As Boolean
        Return Not value.HasValue OrElse value.Value
    End Function

    ''' <summary>The value, or False when it has none.</summary>
    <Extension>
    Public Function ByDefaultFalse(value As Boolean?) As Boolean
        Return value.HasValue AndAlso value.Value
    End Function

End Module

Public Module ExtensionesDeEnum

    ''' <summary>The Description of the enum member, or its name when it has none.</summary>
    <Extension>
    Public Function DescriptionAttribute(value As [Enum]) As String
        If value Is Nothing Then Return Nothing
        Dim field = value.GetType.GetField(value.ToString)
        Dim att = field?.GetCustomAttributes(GetType(System.ComponentModel.DescriptionAttribute), False).Cast(Of System.ComponentModel.DescriptionAttribute).FirstOrDefault
        If att Is Nothing Then
            ' ToString may give an alias (another name of the same value, e.g. MimeType.PlainText = text): the
            ' member that carries the Description is taken.
            att = value.GetType.GetFields(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static).
                Where(Function(f) value.Equals(f.GetValue(Nothing))).
                SelectMany(Function(f) f.GetCustomAttributes(GetType(System.ComponentModel.DescriptionAttribute), False).Cast(Of System.ComponentModel.DescriptionAttribute)).FirstOrDefault
        End If
        Return If(att Is Nothing, value.ToString, att.Description)
    End Function

    ''' <summary>
    ''' The code an enum member is stored under instead of its name: the Code of its
    ''' Description(code, type, key) (the culture codes of ValmeZo's Languages); Nothing when it has none.
    ''' </summary>
    <Extension>
    Public Function CodeAttribute(value As [Enum]) As String
        If value Is Nothing Then Return Nothing
        Dim field = value.GetType.GetField(value.ToString)
        Return field?.GetCustomAttributes(GetType(DescriptionAttribute), False).Cast(Of DescriptionAttribute).FirstOrDefault?.Code
    End Function

End Module
