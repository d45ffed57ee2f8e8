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
            Return GetSpecialDirectory(SpecialDirectories.MyDocuments)
        End Get
    End Property

    ''' <summary>The folder a special directory stands for on this machine; Nothing when it has none.</summary>
    Public Function GetSpecialDirectory(special As SpecialDirectories) As DirectoryInfo
        Dim p As String
        Select Case special
            Case SpecialDirectories.MyDocuments : p = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            Case SpecialDirectories.Temp : p = Path.GetTempPath
            Case SpecialDirectories.Desktop : p = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            Case SpecialDirectories.AppData : p = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
            Case SpecialDirectories.LocalData : p = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
            Case SpecialDirectories.Dropbox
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
            Return CoreModule.GetEnumValues(Of SpecialDirectories)().Select(Function(s) GetSpecialDirectory(s)).Where(Function(d) d IsNot Nothing).ToList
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
        Dim att = field?.GetCustomAttributes(GetType(DescriptionAttribute), False).Cast(Of DescriptionAttribute).FirstOrDefault
        Return If(att Is Nothing, value.ToString, att.Description)
    End Function

    ''' <summary>
    ''' The code an enum member is stored under instead of its name. No enum of the program
    ''' declares one (there is no code attribute), so members are always written by name.
    ''' </summary>
    <Extension>
    Public Function CodeAttribute(value As [Enum]) As String
        Return Nothing
    End Function

End Module
