Imports System.IO

Partial Public Module ExtensionesDeDirectoryInfo

    ''' <summary>A bare repository: HEAD and config files with the objects and refs folders (as 007's location version).</summary>
    <Runtime.CompilerServices.Extension>
    Public Function IsBareGitDirectory(dir As DirectoryInfo) As Boolean
        Return dir.Exists AndAlso
            File.Exists(Path.Combine(dir.FullName, "HEAD")) AndAlso
            File.Exists(Path.Combine(dir.FullName, "config")) AndAlso
            Directory.Exists(Path.Combine(dir.FullName, "objects")) AndAlso
            Directory.Exists(Path.Combine(dir.FullName, "refs"))
    End Function

    ''' <summary>A mirror that has the Norteren branch (CronodoroClient.NorterenBranchName).</summary>
    <Runtime.CompilerServices.Extension>
    Public Function IsNorterenEnabled(dir As DirectoryInfo) As Boolean
        If Not dir.IsBareGitDirectory Then Return False
        Using repo As New LibGit2Sharp.Repository(dir.FullName)
            Return repo.Branches(CronodoroClient.NorterenBranchName) IsNot Nothing
        End Using
    End Function

End Module
