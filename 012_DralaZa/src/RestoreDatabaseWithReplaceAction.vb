' Restores a SQL Server database over an existing one from a backup file. The file is chosen in
' this order: an explicit BakFile, a zipped copy downloaded from an S3 bucket, or the newest dated
' backup in a source directory. Invoke first drops all connections to the target database, then
' runs RESTORE WITH REPLACE. The data and log files are moved to the target's own file locations.
' Their logical names are read from the backup itself with RESTORE FILELISTONLY.
Imports System.IO
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports System.Text

<Category("Sql Server")> <SDL("RESTORE DATABASE WITH REPLACE")>
Public Class RestoreDatabaseWithReplaceAction : Inherits EngineAction
    Public Property Target As IDataSource
    Public Property Source As RestoreSource
    Public Property SourceDatabaseName As String
    Public Property BakFile As FileInfo

    Public Overrides Sub Invoke(engine As EngineContext)
        Dim bak = GetDatabaseBakFile(engine)

        ' The restore runs on a connection with no default database, so the session is not using
        ' the database being replaced.
        Dim db = Target.CloneWithoutDefaultDatabase
        Dim restoreCommandText = RestoreRenreVoCommand(bak)
        Logger.WriteLine(SQL)
        Call (New DisconnectEveryoneAction() With {
            .Connection = db,
            .DatabaseName = Target.DbName
        }).Execute(engine)
        Logger.WriteLine(RestoringDatabase)
        ExecuteNonQuery(db, restoreCommandText, engine)
        Logger.WriteLine(DatabaseRestorationHasBeenCompleted)
    End Sub

    Public Function GetDatabaseBakFile(engine As EngineContext) As FileInfo

        Dim fromS3 = Source?.Bucket
        ' An explicit BakFile wins, even when a bucket is also configured.
        If Me.BakFile IsNot Nothing Then
            Return BakFile
        End If
        If fromS3 IsNot Nothing Then
            Dim path = fromS3.Path
            If path Is Nothing Then
                Throw New CronoException(BackupPathMustBeSpecified)
            End If
            If Not path.Extension = FileExtensions.Sql_Zip Then
                Throw New NotImplementedException(CurrentlyOnlyCompressedCopiesSupported)
            End If
            If engine.BakDirectory Is Nothing Then
                Throw New CronoException(DownloadFolderMustBeDefined)
            End If
            Dim name = CType(Target, DatasourceSqlServer).DatabaseName
            ' For a target named Sales, the download goes to BakDirectory\Downloads\Sales with the
            ' zip extension. It is then unzipped beside it as the same name with the Sql
            ' extension.
            Dim out0 = engine.BakDirectory.CombineDirectory("Downloads").Combine(name).SetExtension(path.Extension)
            fromS3.Bucket.Download(out0, path)
            Dim out1 = engine.BakDirectory.CombineDirectory("Downloads").Combine(name).SetExtension(FileExtensions.Sql)
            out0.UnZipTo(out1, engine)
            Return out1
        End If
        Dim last = Source.LastBackupFile(Me)
        If last.IsZip Then
            ' A zipped backup for source Sales is unzipped next to it as "Sales (unzipped).bak".
            Dim out = last.Directory.Combine($"{SourceDatabaseName} (unzipped).bak")
            last.UnZipTo(out, engine)
            Return out
        End If
        Return last

    End Function

    Public Function RestoreRenreVoCommand(bak As FileInfo) As SqlString
        Dim q = CType(Target, DatasourceSqlServer)
        Dim sb As New StringBuilder
        ' Single quotes in paths and names are doubled so that they stay inside the T-SQL string
        ' literals.
        sb.AppendLine($"RESTORE DATABASE {q.DatabaseName.Encorcheta} FROM DISK='{bak.FullName.Replace("'", "''")}'")
        sb.AppendLine("WITH")
        sb.AppendLine("REPLACE,".Tabulado)
        ' STATS=10 makes SQL Server report progress after every 10 percent.
        sb.AppendLine("STATS=10,".Tabulado)
        sb.AppendLine($"MOVE '{DataLogicalName(bak).Replace("'", "''")}' TO '{q.DataFileLocation().FullName.Replace("'", "''")}',".Tabulado)
        sb.Append($"MOVE '{LogLogicalName(bak).Replace("'", "''")}' TO '{q.LogFileLocation().FullName.Replace("'", "''")}'".Tabulado)
        Return $"SQL `{sb.ToString}`"
    End Function

    Friend Function DataLogicalName(bak As FileInfo) As String
        Return LogicalName("D", bak)
    End Function
    Friend Function LogLogicalName(bak As FileInfo) As String
        Return LogicalName("L", bak)
    End Function
    ''' <summary>
    ''' RESTORE FILELISTONLY returns one row per file in the backup. Its Type column is D for data
    ''' and L for log. The first matching logical name is taken, or Nothing if the backup has no
    ''' file of that type.
    ''' </summary>
    Private Function LogicalName(type As String, bak As FileInfo) As String
        Dim q = $"RESTORE FILELISTONLY  FROM DISK='{bak.FullName.Replace("'", "''")}'"
        Dim q2 = $"SQL `{q}`"
        Return (From dr As DataRow In Target.ExecuteQuery(q2).Rows Where CStr(dr("Type")) = type Select dr("LogicalName")).FirstOrDefault()
    End Function
End Class

<SDL("RESTORE SOURCE")>
Public Class RestoreSource
    Public Property Directory As DirectoryInfo
    Public Property Path As PathString
    Public Property Bucket As AmazonS3BucketPath

    Public Sub New(dir As DirectoryInfo)
        Directory = dir
    End Sub

    Public Sub New(bucket As AmazonS3BucketPath)
        Me.Bucket = bucket
    End Sub

    Public Function LastBackupFile(restore As RestoreDatabaseWithReplaceAction) As FileInfo
        If restore.Source Is Nothing Then
            Throw New CronoException(SourceDirectoryNotSpecified)
        End If

        If restore.SourceDatabaseName Is Nothing Then
            Throw New CronoException(NameOfSourceDatabaseNotSpecified)
        End If
        Dim result As FileLocation = Nothing
        Dim actualDate = Date.Today
        ' Searches backwards one day at a time, starting today, for at most 366 dates (today plus
        ' the previous 365). A .bak file is tried before a .zip for each date. For example, if
        ' today has only a zip file, that zip is returned.
        Do While result Is Nothing And Date.Today.Subtract(actualDate).TotalDays < 366
            result = GetFilename(restore, actualDate, "bak")
            If result Is Nothing Then
                result = GetFilename(restore, actualDate, "zip")
            End If
            actualDate = actualDate.AddDays(-1)
        Loop
        If result Is Nothing Then
            Throw New CronoException(String.Format(NoBackupFoundInIndicatedLocationParameterBetweenParentheses, restore.Source.Directory?.ToString))
        End If
        Return result.File
    End Function

    Private Function GetFilename(restore As RestoreDatabaseWithReplaceAction, bakDate As Date, extension As String) As FileLocation
        ' The search uses this RestoreSource's own Directory, while the error message above
        ' reports restore.Source.Directory.
        Dim filename = BackupDatabaseAction.GetFilename(Me.Directory, restore.SourceDatabaseName, bakDate, extension)
        If filename.Exists Then
            Return filename.ToFileLocation
        End If
        Return Nothing
    End Function
End Class
