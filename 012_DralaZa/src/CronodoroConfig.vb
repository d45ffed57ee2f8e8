' Holds the directories to search for databases and an optional GitHub token, and adds directories
' only when no equivalent one is already listed.
Imports System.IO
Imports ValmeZo
Imports Sydadex.Sql

Partial Public Class CronodoroConfig
    Implements IYamlConfig
    Public Property DatabasesDirectories As IEnumerable(Of DirectoryInfo)
    Sub New()
    End Sub

    Sub New(dirs As IEnumerable(Of DirectoryInfo))
        Me.DatabasesDirectories = dirs.ToList()
    End Sub
    Sub New(dirs As IEnumerable(Of DirectoryInfo), token As GitHubToken)
        Me.DatabasesDirectories = dirs.ToList()
        ' A Nothing token leaves GithubToken as Nothing.
        Me.GithubToken = token?.Token
    End Sub
    <NoSerialize>
    Public Property GithubToken As String
    Public Function AddDatabaseDirectory(dir As DirectoryInfo)
        ' Duplicates are detected with IsSameFile rather than by comparing paths, and a duplicate
        ' returns False with the list left unchanged.
        If DatabasesDirectories.Any(Function(existingDir) existingDir.IsSameFile(dir)) Then
            Return False
        Else
            DatabasesDirectories = DatabasesDirectories.ConcatOne(dir)
            Return True
        End If
    End Function
End Class
