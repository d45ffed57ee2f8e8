' Keeps dated copies of copied text and exported files in a per-user, per-month folder under the
' copies directory. Each registration hands its copy action to a background run. On the calling
' thread it then deletes month folders older than the retention window, and any failure there is
' swallowed silently. OutputFile builds timestamped names inside the current month folder.
Imports System.IO
Imports Sydadex.Sql

Public MustInherit Class ExportRegister
    Implements IStatic

    Public Const MinNumberOfRecordsToRegister As Integer = 100
    Public Const NumberOfMonthsToKeepHistory As Integer = 12
    Friend Shared ReadOnly Property CurrentCopiesDirectory As DirectoryInfo
        Get
            Return SydadexDirectories.CopiesDirectory.CombineDirectory(Environment.UserName.ToValidFilename).CombineExistingDirectory(Date.Today.ToYYYYMM)
        End Get
    End Property
    Private Shared Sub RegisterCopyExport(action As Action)

        Try
            action.SurroundWithTry.RunInBackground

            Dim firstDayOfCurrentMonth = Date.Today.FirstDayOfTheMonth
            ' With 12 months kept, the cutoff is the first day of the same month one year earlier.
            ' Folders whose names parse to that day or earlier are deleted, so the current month
            ' and the eleven before it remain.
            Dim firstDayToDelete = firstDayOfCurrentMonth.AddMonths(-NumberOfMonthsToKeepHistory)
            Dim directories = CurrentCopiesDirectory.Parent.GetDirectories.ToList
            For Each directory In directories
                Dim dateDir = directory.Name.TryToDate
                If dateDir IsNot Nothing AndAlso dateDir <= firstDayToDelete Then
                    directory.DeleteIfExists(Nothing)
                End If
            Next
        Catch ex As Exception
            ex.ExcepcionSilenciosa
        End Try

    End Sub
    Public Shared Sub RegisterCopy(data As String, name As String)
        RegisterCopyExport(Sub()
                               ' Empty text, or text with fewer than 100 lines, is not kept.
                               If Not data.IsNullOrEmpty AndAlso data.LinesCount >= MinNumberOfRecordsToRegister Then
                                   Dim output = OutputFile($"{name}.txt")
                                   output.WriteText(data)
                               End If
                           End Sub)
    End Sub
    Public Shared Sub RegisterExport(file As FileInfo)
        RegisterCopyExport(Sub()
                               If file IsNot Nothing AndAlso file.ExistsNow Then
                                   Dim output = OutputFile(file.Name)
                                   file.CopyTo(output.FullName, True)
                               End If
                           End Sub)
    End Sub
    Private Shared Function OutputFile(nameWithExtension As String) As FileInfo
        Dim output = CurrentCopiesDirectory.Combine($"{Date.Now.IsoDateForFilename} {nameWithExtension}")
        If output.Exists Then
            ' On a name clash it waits and rebuilds the name once from a fresh timestamp; the
            ' second name is not checked again.
            CurrentProcess.Sleep(1)
            output = CurrentCopiesDirectory.Combine($"{Date.Now.IsoDateForFilename} {nameWithExtension}")
        End If
        Return output
    End Function
End Class
