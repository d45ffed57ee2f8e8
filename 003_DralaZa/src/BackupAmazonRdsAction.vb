' Backs up each database on the engine's connection whose name matches Pattern, except rdsadmin,
' to the S3 Bucket, running one BackupAmazonRdsDatabaseAction per database, and then uploads a
' JSON log of those actions. The backup keys and the log share the monthly folder MonthlyPath,
' which is built from BakDate. The same log is also written to BAKS/LastLog.txt, replacing it on
' each run.
Imports ValmeZo
Imports Sydadex.Sql
Imports ValmeZo.Language

<SDL("BACKUP AMAZON RDS")>
<Category("Sistema")>
Public Class BackupAmazonRdsAction
    Inherits EngineAction
    Implements HiddenFeature

    Public Property Pattern As String
    Public Property Bucket As String
    ''' <summary>
    ''' Set when the action is created, so every backup in one run shares the same date in its file
    ''' name and monthly folder, while the log file name uses the time SaveLog runs.
    ''' </summary>
    Public BakDate As Date = Date.Now

    Public Overrides Sub Invoke(engine As EngineContext)
        If Bucket Is Nothing Then Throw New NullReferenceException(NameOf(Bucket))

        Dim ds = engine.Connection
        ds.CheckConnection()

        Dim info As New SqlServerBackupInfo(ds)
        For Each dbName As String In DatabaseNames(ds)
            Dim action As New BackupAmazonRdsDatabaseAction With {.DatabaseName = dbName, .BakLocation = $"s3://{Bucket}/{GetBackupPath(dbName)}"}
            ' An exception from one database ends the loop before SaveLog, so no log is uploaded
            ' for that run.
            action.Execute(engine)
            info.Backups.Add(action)
        Next
        SaveLog(info)
    End Sub

    Public Function GetBackupPath(dbName As String) As Object
        Dim filename = $"{dbName.ToValidFilenameWithDate(BakDate, "bak")}"
        Dim path As String = $"{MonthlyPath}/{filename}"
        Return path
    End Function

    Private Sub SaveLog(info As SqlServerBackupInfo)
        Dim client As New AmazonClient
        Dim s3 = client.S3
        Dim file = TempDirectory.Combine($"BAK RDS\log {Date.Now.ToValidFilename}.txt")
        file.CreateDirectoryAndWriteText(info.JsonSerialize)
        s3.PutObject(Bucket, $"{MonthlyPath}/{file.Name}", file, Nothing)
        s3.PutObject(Bucket, $"{BasePath}/LastLog.txt", file, Nothing)
    End Sub

    Public Function DatabaseNames(ds As IDataSource) As IEnumerable(Of String)
        Return ds.Databases.Where(Function(db) db.MatchWildCards(Pattern)).ExceptOne("rdsadmin").ToList
    End Function

    Private ReadOnly Property BasePath As String
        Get
            Return "BAKS"
        End Get
    End Property

    Friend ReadOnly Property MonthlyPath As String
        Get
            Return $"{BasePath}/AMAZON RDS {BakDate.ToYYYYMM}".NoTranslate
        End Get
    End Property
End Class
