' Backs up a single database for its parent BackupAction, optionally zips the file, then deletes
' older backups that the rotation scheme no longer keeps. Each file is named from the database
' name plus a day stamp inside the parent's output folder. There is one file per database per day,
' and a second run on the same day replaces it. Rotation finds existing backups by probing those
' names day by day rather than listing the folder.
Imports ValmeZo
Imports Sydadex.Sql

Public Class BackupDatabaseAction
    Inherits EngineAction

    Private ReadOnly DatabaseName As String
    Private ReadOnly BackupAction As BackupAction

    Sub New(backup As BackupAction, db As String)
        Me.BackupAction = backup
        Me.DatabaseName = db
    End Sub


    Public Overrides Sub Invoke(engine As EngineContext)
        Dim date0 As Date = Date.Now
        Dim filename As IO.FileInfo = GetBakFilename(date0, engine)
        Backup(filename, engine)
        If Me.BackupAction.ZipFiles Then
            Dim zip As IO.FileInfo = GetZipFilename(date0, engine)
            ' An earlier zip from the same day is removed before compressing, and the .bak is then
            ' deleted, leaving only the zip, which GetFilename expects for naming and purging when
            ' ZipFiles is True.
            zip.DeleteIfExists()
            filename.ZipTo(zip, engine)
            filename.Delete()
            filename = zip
            Logger.WriteLine(String.Format(Language.Literals.TheBackupHasBeenCompressedColonParameter, filename.Name))
        End If
        Purgue(engine)
    End Sub

    Sub Backup(output As IO.FileInfo, engine As EngineContext)
        output.Directory.CreateIfNotExists
        ' Quotes in the path are doubled to keep the T-SQL literal intact; INIT overwrites any
        ' backup sets already in the file, and CHECKSUM has the server verify pages while writing.
        Dim sqlcmd As String = $"BACKUP DATABASE {DatabaseName.EncorchetaSiToca} TO DISK='{output.FullName.Replace("'", "''")}' WITH INIT,CHECKSUM"
        sqlcmd = "SQL `" & sqlcmd & "`"
        ExecuteNonQuery(Me.BackupAction.Connection, sqlcmd, engine)

        Logger.WriteLine(String.Format(Language.Literals.TheBackUpHasBeenCreatedColonParameter, output.Name))
    End Sub

    Sub Purgue(jobengine As EngineContext)
        If BackupAction.Rotation Is Nothing Then
            Logger?.WriteLine(Language.Literals.RotationSchemeNotDefined)
            Return
        End If
        ' Purging runs after the new backup exists, so today's file is counted among the kept
        ' dates; each DatesToPurgue call rescans the folder.
        If DatesToPurgue(jobengine).Count = 0 Then
            Logger?.WriteLine(Language.Literals.ThereAreNoOldBackupsPendingToDelete)
            Return
        End If
        For Each d In DatesToPurgue(jobengine)
            Dim filename = GetFilename(d, jobengine)
            filename.DeleteIfExists
            Logger?.WriteLine(String.Format(Language.Literals.OldBackupDeletedColonParameter, filename.Name))
        Next
    End Sub

    Function DatesToPurgue(engine As EngineContext) As IEnumerable(Of Date)
        If BackupAction.Rotation Is Nothing Then Return {}
        Return BackupAction.Rotation.GetDatesToPurge(ExistingBackups(engine))
    End Function

    Function GetFilename(d As Date, extension As String, engine As EngineContext) As IO.FileInfo
        Return GetFilename(BackupAction.ActualOutputDirectory(engine), DatabaseName, d, extension)
    End Function

    Shared Function GetFilename(dir As IO.DirectoryInfo, db As String, d As Date, extension As String) As IO.FileInfo
        Return dir.Combine($"{db.ToValidFilename} {d.ToYYYYMMDD}.{extension}")
    End Function

    Function GetBakFilename(d As Date, engine As EngineContext) As IO.FileInfo
        Return GetFilename(d, "bak", engine)
    End Function

    Function GetZipFilename(d As Date, engine As EngineContext) As IO.FileInfo
        Return GetFilename(d, "zip", engine)
    End Function

    Function GetFilename(d As Date, engine As EngineContext) As IO.FileInfo
        If BackupAction.ZipFiles Then
            Return GetZipFilename(d, engine)
        Else
            Return GetBakFilename(d, engine)
        End If
    End Function


    Function ExistingBackups(engine As EngineContext) As IEnumerable(Of Date)
        ' Probes today and the 999 days before it; a backup dated outside that window is neither
        ' kept nor purged.
        Dim xdates = Enumerable.Range(0, 1000).Select(Function(i) Date.Today.AddDays(-i)).ToList
        Dim ydates = xdates.Where(Function(d) GetFilename(d, engine).Exists)
        Return ydates.Select(Function(d) d)
    End Function

    Public Overrides Function ToString() As String
        Return String.Format(Language.Literals.DatabaseParameter, DatabaseName)
    End Function

End Class
