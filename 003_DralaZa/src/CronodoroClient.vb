' Fetches GitHub repositories into local bare mirrors. UpdateAll gathers the full names of local
' directories with norteren enabled, fails if there are none, and calls Update for each one while
' printing a padded progress line. Update mirrors the repository through OctokitRepository when no
' local directory exists and rejects an existing directory that is not a bare Git directory. It
' then updates the local repo. CommitDedication creates an empty commit on the norteren branch.
' Each call to GitHub uses the Credentials set in the constructor.
Imports ValmeZo
Imports Sydadex.Sql

Partial Public Class CronodoroClient

    Public Const LogBranchName As String = "log"
    Public Const NorterenBranchName As String = "norteren"

    Public Property Credentials As GitHubToken

    Public Sub New(token As String)
        Me.New(New GitHubToken(token))
    End Sub

    Public Sub New(token As IGitHubToken)

        Credentials = token

    End Sub

    Public Shared Function DefaultClient() As CronodoroClient
         Return New CronodoroClient(Config.Common.GitHubToken)
    End Function

    Public Sub UpdateAll()

        ' Only directories with norteren enabled are fetched; the others are skipped silently.
        Dim dirs As List(Of String) = CronodoroDb.AllRepoDirectories.Where(Function(dir) dir.IsNorterenEnabled()). _
            Select(Function(dir) dir.CronodoroRepositoryFullName()).ToList()

        Dim maxSize As Integer = dirs.MaxLength
        If dirs.IsEmpty Then Throw New SydadexException("No existe ningún repositorio local.")
        For Each dir As String In dirs
            ' Labels are right-aligned to maxSize + 4 columns so the progress lines up across
            ' repositories.
            Dim name = dir.Entreparentesis.PadLeft(maxSize + 4)
            ConsoleOutput.WriteLineGreen($"{name} Se inicia la actualización (fetch).")
            Update(dir)
        Next
    End Sub

    Public Sub Update(fullname As String)

        Dim localDirectory As IO.DirectoryInfo = CronodoroDb.GetLocalRepositoryDirectory(fullname)

        ' After mirroring, control falls through and the same localDirectory is opened and
        ' updated.
        If Not localDirectory.Exists Then
            'err: red or git errors
            Dim octo As New OctokitRepository(fullname, Credentials)
            octo.Mirror(CronodoroDb.BaseMirrorDirectory)

        ElseIf Not localDirectory.IsBareGitDirectory() Then
            Throw New CronodoroException($"No es un directorio GIT válido ({localDirectory.FullName})")
        End If

        Dim repo As New CronodoroRepo(localDirectory)

        repo.Update(Credentials)

    End Sub

    Public Function GetCronodoroDb() As CronodoroDb
        Return New CronodoroDb
    End Function

    Public Function CommitDedication(fullName As String, message As String) As String

        Dim octo As New OctokitRepository(fullName, Credentials)
        Return octo.EmptyCommit(message, NorterenBranchName)

    End Function

End Class
