' Helpers that check whether a Process is this process, or was started from the same executable
' file.
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

Public Module ExtensionesDeProcess

    <Extension>
    Private Function Filename(process As Process) As String
        ' Reading MainModule can throw for another process, so any exception gives Nothing instead
        ' of a path.
        Try
            Return process?.MainModule?.FileName
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    <Extension>
    Public Function IsCurrent(process As Process) As Boolean
        Return process.Id = Process.GetCurrentProcess.Id
    End Function

    <Extension>
    Public Function IsSameFileAsCurrent(process As Process) As Boolean
        Return process.Filename.EsEquivalente(Process.GetCurrentProcess.Filename)
    End Function

End Module
