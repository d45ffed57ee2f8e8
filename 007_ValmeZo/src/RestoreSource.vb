' Finds the newest backup of a database in Directory by probing, for each date, the file names
' that BackupDatabaseLegacyAction.GetFilename builds.
Imports System.IO
Imports Sydadex.Sql

<Obsolete("Solo se usa en tests")>
<SDL("RESTORE SOURCE")>
Public Class RestoreSource

    Public Property Directory As DirectoryInfo
    Public Property Path As PathString
    Public Sub New(dir As DirectoryInfo)
        Directory = dir
    End Sub

    Public Function LastBackupFile(dbName As String) As FileInfo
        If dbName Is Nothing Then Throw New CronoException(Language.Literals.NameOfSourceDatabaseNotSpecified)
        Dim result As FileInfoLocation = Nothing
        Dim today As Date = Date.Today
        ' Walks back one day at a time from today while the gap stays under 366 days, so 366 dates
        ' are tried, today included. On each date a .bak file is preferred over a .zip.
        While result Is Nothing And Date.Today.Subtract(today).TotalDays < 366
            result = GetFilename(dbName, today, "bak")
            If result Is Nothing Then
                result = GetFilename(dbName, today, "zip")
            End If
            today = today.AddDays(-1)
        End While
        ' When nothing is found within that span, this throws instead of returning Nothing.
        If result Is Nothing Then Throw New CronoException(Language.Literals.NoBackupFoundInIndicatedLocationParameterBetweenParentheses.ToFormatDotNet(Directory?.ToString))
        Return result.File
    End Function

    Private Function GetFilename(dbName As String, bakDate As Date, extension As String) As FileInfoLocation
        Dim f = BackupDatabaseLegacyAction.GetFilename(Directory, dbName, bakDate, extension)
        If f.Exists Then
            Return f.ToFileLocation
        End If
        Return Nothing
    End Function

End Class
