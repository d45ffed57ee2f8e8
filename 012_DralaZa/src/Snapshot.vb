' Captures a directory's state as per-file records holding relative path, size, MD5 hash and
' modification time, then compares two captures to report created, deleted and modified files. A
' snapshot is built from a DirectoryInfo by listing its visible files, dropping the snapshot mark
' file and sorting the rest by full name. GetAlterations pairs files across the stored and current
' snapshots by relative path through Find, then compares their hashes.
Imports System.IO
Imports ValmeZo
Imports Sydadex.Sql

<SDL("DIRECTORY SNAPSHOT")>
Public Class SnapshotDirectoryInfo
    Property Directory As DirectoryInfo
    ReadOnly Property FileCount As Integer
        Get
            Return Files.Count
        End Get
    End Property
    ReadOnly Property SizeMb As Double
        Get
            ' Sums the sizes in bytes and divides by 1,048,576, so 3,145,728 bytes gives 3.00.
            Return (Files.Sum(Function(f) f.Size) / (1024 * 1024)).Round(2)
        End Get
    End Property
    Property Files As New List(Of SnapshotFilesInfo)
    Sub New()
    End Sub
    Sub New(dir As DirectoryInfo)
        Me.Directory = dir
        Dim fis = dir.GetAllVisibleFiles.ToList
        ' The mark file is filtered out so the snapshot's own marker never shows up as a created
        ' or modified file.
        Dim marca = ExtensionesDeFileInfo.SnapshotMark(Directory)
        Me.Files = fis.Where(Function(f) Not f.IsSameFile(marca)).OrderBy(Function(f) f.FullName).Select(Function(f) New SnapshotFilesInfo(Me, f)).ToList
    End Sub
    Friend Overloads Function GetAlterations(source As DirectoryInfo) As IEnumerable(Of SnapshotAlteration)
        Dim actualSnapshot As New SnapshotDirectoryInfo(source)
        Return GetAlterations(actualSnapshot)
    End Function
    Friend Overloads Function GetAlterations(actual As SnapshotDirectoryInfo) As IEnumerable(Of SnapshotAlteration)
        Dim output As New List(Of SnapshotAlteration)
        ' Stored files with no same-path match in the current snapshot are reported as deleted.
        output.AddRange((From f In Me.Files Select New af(Of SnapshotFilesInfo, SnapshotFilesInfo)(f, actual.Find(f))).
         Where(Function(a) a.actualID Is Nothing).
         Select(Function(f) New SnapshotAlteration(f.f, AlterationStatus.Deleted)))
        ' Matched files count as modified only when their MD5 differs; size and date are not
        ' compared.
        output.AddRange((From f In Me.Files Select New af(Of SnapshotFilesInfo, SnapshotFilesInfo)(f, actual.Find(f))).
         Where(Function(f) f.actualID IsNot Nothing AndAlso
         Not f.actualID.MD5 = f.f.MD5).
         Select(Function(f) New SnapshotAlteration(f.f, AlterationStatus.Modified)))
        ' Current files with no stored match are created, so the output lists deleted, then
        ' modified, then created entries.
        output.AddRange((From f In actual.Files Select New ag(Of SnapshotFilesInfo, SnapshotFilesInfo)(f, Me.Find(f))).
         Where(Function(f) f.antiguoId Is Nothing).
         Select(Function(f) New SnapshotAlteration(f.f, AlterationStatus.Created)))
        Return output
    End Function
    Friend Function Find(fileId As SnapshotFilesInfo) As SnapshotFilesInfo
        ' SingleOrDefault returns Nothing when no path matches and throws when two records share a
        ' path.
        Dim output = Me.Files.Where(Function(f) f.Path = fileId.Path).SingleOrDefault
        ' This is reached when a snapshot is searched for one of its own records, as when a
        ' snapshot is compared with itself.
        If output Is fileId Then
            Throw New NotImplementedException(Language.Literals.ItHasNotSenseToFindItself)
        End If
        Return output
    End Function
End Class
Public Enum AlterationStatus
    Created
    Deleted
    Modified
End Enum
Friend Class SnapshotAlteration
    Property Status As AlterationStatus
    Property FileId As SnapshotFilesInfo
    Sub New(fileId As SnapshotFilesInfo, status As AlterationStatus)
        Me.Status = status
        Me.FileId = fileId
    End Sub
    Function FileInfo() As FileInfo
        ' A deleted file no longer exists on disk, so no FileInfo can be built for it.
        If Status = AlterationStatus.Deleted Then
            Throw New NotImplementedException(Language.Literals.TheFileDoesNotExists)
        End If
        Dim output = FileId.Base.Combine(FileId.Path)
        Return output
    End Function
    Function Path() As String
        Return FileId.Path
    End Function
End Class
<SDL("FILE ID", SerializationModes.XML)>
Public Class SnapshotFilesInfo
    ''' <summary>
    ''' Only the second constructor sets Base; the parameterless one leaves it Nothing, and FileInfo
    ''' on an alteration combines Base with Path.
    ''' </summary>
    Friend ReadOnly Base As DirectoryInfo
    Property Path As String
    Property Size As Integer
    Property MD5 As String
    Property ModificationDate As DateTime
    Sub New()
    End Sub
    Sub New(snapshot As SnapshotDirectoryInfo, fi As FileInfo)
        Me.Base = snapshot.Directory
        Me.MD5 = fi.Md5Hash
        Me.Size = fi.Length
        ' This root-relative path is the key that Find matches on.
        Me.Path = fi.RelativePathFrom(Me.Base)
        Me.ModificationDate = fi.ModificationDate
    End Sub
End Class
