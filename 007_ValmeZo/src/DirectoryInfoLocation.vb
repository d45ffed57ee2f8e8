' Wraps a DirectoryInfo behind IDirectoryLocation, so directory work goes through one object:
' listing, combining paths, creating and deleting. Each path-based constructor converts its input
' and chains to the DirectoryInfo overload, which applies AddEndingSlashIfMissing. Child and
' parent directories are returned as new wrappers built the same way. For serialization,
' SerializeAs hands over the wrapped DirectoryInfo itself, and the Directory property carries
' SerializeAsString.
Imports System.IO
Imports Sydadex.Sql

<SDL("DIRECTORY LOCATION", SerializationModes.Extended)>
Public Class DirectoryInfoLocation
    Implements IDirectoryLocation, ICustomSerialize

    <SerializeAsString>
    Public Property Directory As DirectoryInfo

    Public ReadOnly Property DirectoryName As String Implements IDirectoryLocation.DirectoryName
        Get
            Return Directory.Name
        End Get
    End Property

    Public ReadOnly Property Localizator As String Implements ILocation.Localizator
        Get
            Return Directory.FullName
        End Get
    End Property

    ''' <summary>
    ''' Leaves Directory as Nothing, so it must be assigned before any member that reads it.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(path As String)
        Me.New(path.ToDirectoryInfo)
    End Sub

    Public Sub New(path As GenericPathString)
        Me.New(path.ConvertTo(Of DirectoryInfo)(Nothing))
    End Sub

    Public Sub New(dir As DirectoryInfo)
        Directory = dir.AddEndingSlashIfMissing
    End Sub

    Public Sub Delete() Implements IDirectoryLocation.Delete
        ' Passing True deletes recursively, including all contained files and subdirectories.
        Directory.Delete(True)
    End Sub

    Public Function Exists() As Boolean Implements IDirectoryLocation.Exists
        Return Directory.ExistsNow
    End Function

    Public Function CombineFile(filePath As String) As FileLocation Implements IDirectoryLocation.CombineFile
        Return Directory.Combine(filePath).ToFileLocation
    End Function

    Public Function CombineDirectory(directoryPath As String) As IDirectoryLocation Implements IDirectoryLocation.CombineDirectory
        Return New DirectoryInfoLocation(Me.Directory.CombineDirectory(directoryPath))
    End Function

    Public Sub Create() Implements IDirectoryLocation.Create
        Directory.Create()
    End Sub

    Public Function ParentDirectory() As IDirectoryLocation Implements IDirectoryLocation.ParentDirectory
        ' A root directory has no Parent, so the method returns Nothing rather than a wrapper.
        Return If(Directory.Parent Is Nothing, Nothing, New DirectoryInfoLocation(Directory.Parent))
    End Function

    Public Function GetFiles(pattern As String, mode As SearchOption) As IEnumerable(Of FileLocation) Implements IDirectoryLocation.GetFiles
        Dim ret As IEnumerable(Of FileLocation) = {}
        ' The pattern may hold several comma-separated masks. For example, "*.vb, *.txt" runs two
        ' searches and concatenates their results, so a file matching both masks appears twice.
        For Each f In pattern.Split(",")
            ' Each match is rebuilt from its path relative to this directory.
            ret = ret.Concat(Directory.GetFiles(f.Trim(), mode).Select(Function([file]) Me.Combine(Directory.RelativePath([file]))))
        Next
        ' The final order follows each file's Localizator string, not the order of the masks.
        Return ret.OrderBy(Function(file) file.Localizator)
    End Function

    Public Function GetDirectories() As IEnumerable(Of IDirectoryLocation) Implements IDirectoryLocation.GetDirectories
        ' Only immediate subdirectories are listed, matching every name.
        Return From d In Directory.GetDirectories("*", SearchOption.TopDirectoryOnly) Select New DirectoryInfoLocation(d)
    End Function

    Public Function GetAllPaths() As IEnumerable(Of String) Implements IDirectoryLocation.GetAllPaths
        Dim ret As New List(Of String)
        ' Directory entries get exactly one trailing backslash to tell them apart from files, e.g.
        ' sub\ next to sub\a.txt; both lists are relative to this directory and are sorted
        ' together.
        ret.AddRange(Directory.GetAllDirectories.Select(Function(d) Directory.RelativePath(d).TrimSlashes + "\"))
        ret.AddRange(Directory.GetFilesAllDirectories("*.*").Select(Function(d) Directory.RelativePath(d).TrimSlashes))
        Return ret.Ordered
    End Function

    Public Function SerializeAs() As Object Implements ICustomSerialize.SerializeAs
        Return Directory
    End Function

End Class
