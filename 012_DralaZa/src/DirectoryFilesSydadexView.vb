' Lists the files in a directory as a table, one row per file. The directory name may hold
' placeholders, which are resolved from the shared context. Each row gives the file's relative
' path, name parts, size, depth and modification date, plus an MD5 hash when IncludeHash is set.
Imports ValmeZo
Imports Sydadex.Sql
Imports System.IO

<Name("Sydadex$DirectoryFiles")>
Public Class DirectoryFilesSydadexView
    Inherits DataTableCronoView
    Property DirectoryName As String
    Property Pattern As String = "*.*"
    Property AllDirectories As Boolean = False
    Property IncludeHash As Boolean = False
    Public Overrides Function Table(context As ISharedContext) As DataTable
        Dim dir = DirectoryName.Replace(context).ToDirectoryInfo
        Dim result = New DataTable
        result.AddColumn(Of String)("Path")
        result.AddColumn(Of String)("Name")
        result.AddColumn(Of String)("NameWithoutExtension")
        result.AddColumn(Of String)("Extension")
        result.AddColumn(Of Long)("Length")
        result.AddColumn(Of Integer)("Level")
        result.AddColumn(Of Date)("ModificationDate")
        If IncludeHash Then
            result.AddColumn(Of String)("MD5")
        End If
        ' AllDirectories widens the search from the top directory to every subdirectory, and
        ' Pattern defaults to *.* so every file matches.
        Dim option_ As SearchOption = If(Me.AllDirectories, SearchOption.AllDirectories, SearchOption.TopDirectoryOnly)
        For Each file In dir.GetFiles(Me.Pattern, option_)
            Dim relpath As String = dir.RelativePath(file)
            ' Level is the segment count of the relative path minus one, so "a.txt" gives 0 and
            ' "sub/a.txt" gives 1.
            Dim level As Integer = relpath.SplitSlashes.Count - 1
            ' Values follow the column order added above, and the hash goes last to match the MD5
            ' column.
            Dim values As List(Of Object) = {relpath, file.Name, file.NameWithoutExtension, file.Extension, file.Length, level, file.ModificationDate}.ToList
            If IncludeHash Then
                values.Add(file.Md5Hash)
            End If
            result.Rows.Add(values.ToArray)
        Next
        Return result
    End Function
End Class
