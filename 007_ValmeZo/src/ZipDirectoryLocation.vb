' Treats a folder path inside an open zip archive as a directory. The path is kept normalized as
' /a/b/, and ValidEntryName drops the leading slash so the path can be compared by prefix with
' entry full names. Directories are implicit: existence, listing and deletion all come from
' entries that share that prefix, and subdirectories are derived from the paths of files beneath
' this one.
Imports System.Diagnostics.CodeAnalysis
Imports System.IO
Imports System.IO.Compression
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

Public Class ZipDirectoryLocation
    Implements IDirectoryLocation

Public ReadOnly Property Localizator As String Implements ILocation.Localizator

    Public ReadOnly Property DirectoryName As String Implements IDirectoryLocation.DirectoryName
        Get
            ' For /a/b/ this yields b, and the root yields Nothing.
            Dim ult = Me.Localizator.TrimSlashes.SplitSlashes.LastOrDefault
            If ult Is Nothing Then Return Nothing
            Return ult.NullIfEmpty
        End Get
    End Property
    Private ReadOnly ZipArchive As ZipArchive

    Public ReadOnly Property ValidEntryName As String
        Get
            Return Me.Localizator.TrimStartingSlash
        End Get
    End Property

Public ReadOnly Property IsRoot() As Boolean
Get
Return Me.Localizator = "/"
End Get
End Property

Public Sub New(zipArchive As ZipArchive)
Me.ZipArchive = zipArchive
Me.Localizator = "/"
End Sub

Public Sub New(zipArchive As ZipArchive, localizator As String)
        Me.ZipArchive = zipArchive
        localizator = localizator.ToWebSlashes
        ' The trailing slash keeps prefix matches to whole folders, so a/ matches a/x.txt but not
        ' ab/x.txt.
        If Not localizator.StartsWith("/") Then localizator = "/" & localizator
        If Not localizator.EndsWith("/") Then localizator = localizator & "/"
        Me.Localizator = localizator
End Sub

''' <summary>
''' There is nothing to create, because a folder exists as soon as an entry carries its prefix.
''' </summary>
Public Sub Create() Implements IDirectoryLocation.Create
End Sub

Public Function CombineFile(filePath As String) As FileLocation Implements IDirectoryLocation.CombineFile
Dim newPath = System.IO.Path.Combine(Me.Localizator, filePath).ReplaceWindowsSlashesForWebSlashes
Return New ZipFileLocation(Me.ZipArchive, newPath)
End Function

Public Function CombineDirectory(directoryPath As String) As IDirectoryLocation Implements IDirectoryLocation.CombineDirectory
Dim newPath = System.IO.Path.Combine(Me.Localizator, directoryPath).ReplaceWindowsSlashesForWebSlashes
Return New ZipDirectoryLocation(Me.ZipArchive, newPath)
End Function

Public Function Exists() As Boolean Implements IDirectoryLocation.Exists
' The root has an empty prefix and always exists.
If Me.ValidEntryName.IsEmpty Then Return True
Return Me.ZipArchive.Entries.Any(Function(entry) entry.FullName.StartsWith(Me.ValidEntryName))
End Function

Public Sub Delete() Implements IDirectoryLocation.Delete
' The entries are materialized first because deleting an entry changes the Entries collection
' being enumerated.
Dim archivos = Me.ZipArchive.Entries.Where(Function(entry) entry.FullName.StartsWith(Me.ValidEntryName)).ToList
For Each archivo In archivos
archivo.Delete()
Next
End Sub

Public Function ParentDirectory() As IDirectoryLocation Implements IDirectoryLocation.ParentDirectory
If Me.IsRoot Then Return Nothing
' For /a/b/ the trailing segment is dropped and the constructor re-adds the slashes, giving /a/.
Return New ZipDirectoryLocation(Me.ZipArchive, Me.Localizator.TrimFinalSlash.SplitSlashes.AllButLast.Join("/"))
End Function

Public Function GetFiles(pattern As String, mode As SearchOption) As IEnumerable(Of FileLocation) Implements IDirectoryLocation.GetFiles

Dim rta = Me.ZipArchive.Entries.Where(Function(entry) entry.FullName.StartsWith(Me.ValidEntryName) AndAlso
							  Not entry.FullName.EndsWith("/"))

' Only the part after the prefix is checked: under a/, a/x.txt stays and a/c/y.txt is dropped.
If mode = SearchOption.TopDirectoryOnly Then rta = rta.Where(Function(entry) entry.FullName.Substring(Me.ValidEntryName.Length).IndexOf("/") < 0)

' The pattern applies to the entry's file name only, not to its folder path.
rta = rta.Where(Function(entry) entry.Name.MatchWildCards(pattern))

Return rta.OrderBy(Function(f) f.FullName).Select(Function(f) New ZipFileLocation(Me.ZipArchive, f.FullName)).ToList

End Function

Public Function GetDirectories() As IEnumerable(Of IDirectoryLocation) Implements IDirectoryLocation.GetDirectories

' GetFiles excludes folder entries ending in /, so empty folders are not listed.
Dim archivos = Me.GetFiles("*", SearchOption.AllDirectories).
				Select(Function(file) New With {file, .dirLocation = file.ParentDirectory.RelativePathFrom(Me)})

Dim dirs = archivos.Select(Function(a) New With {a, .firstDir = a.dirLocation.TrimSlashes.SplitSlashes.FirstOrDefault}).
		Where(Function(a) Not a.a.dirLocation.IsNullOrEmpty).
		OrderBy(Function(a) a.a.dirLocation)

' Files directly in this folder have an empty relative folder and are skipped. For files a/x,
' a/b/y and c/z under the root, the result is a and c.
Return dirs.Select(Function(p) p.firstDir).Distinct().Select(Function(dir) Me.CombineDirectory(dir)).ToList

End Function

Public Function GetAllPaths() As IEnumerable(Of String) Implements IDirectoryLocation.GetAllPaths
Return Me.GetFiles("*", SearchOption.AllDirectories).
	Select(Function(file) file.Localizator).
	ToAccessiblePath(False)
End Function

End Class
