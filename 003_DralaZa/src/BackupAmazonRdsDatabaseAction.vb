' Starts a SQL Server backup of one RDS database to an S3 object through
' msdb.dbo.rds_backup_database, then polls msdb.dbo.rds_task_status until the task leaves the
' CREATED or IN_PROGRESS state. Arn turns BakLocation into an S3 ARN, and RenreVo places that ARN
' in the exec statement. Invoke reads the returned task_id and hands it to WaitTask. When Data is
' set, Invoke calls ExecuteDataActions instead, and the row constructor copies a row's columns
' over the parent's values.
Imports ValmeZo
Imports Sydadex.Sql
Imports ValmeZo.Language
Imports DralaZa.Literals

<SDL("BACKUP AMAZON RDS DATABASE")>
<Category("Sistema")>
Public Class BackupAmazonRdsDatabaseAction
    Inherits EngineAction
    Implements IHasDataProperty
    Implements HiddenFeature

    ''' <summary>
    ''' Reading always gives Nothing and assigning always throws an error that points to
    ''' SourceConnectionName.
    ''' </summary>
    Public Property SourceConnection As IDataSource
        Get
            Return Nothing
        End Get

        Set(value As IDataSource)
            Throw New SydadexException("La propiedad 'SourceConnection' está obsoleta, use 'SourceConnectionName' en su lugar.")
        End Set
    End Property

    Public Property SourceConnectionName As String
    Public Property BakLocation As String
    Public Property DatabaseName As String

    Public Overrides Sub Invoke(engine As EngineContext)
        Dim source = engine.GetConnectionByNameOrDefault(SourceConnectionName).CloneWithoutDefaultDatabase

        If Data IsNot Nothing Then Me.ExecuteDataActions(engine) : Exit Sub

        engine.WriteText(String.Format(StartsBackupOfColonParameter, DatabaseName))
        engine.WriteText($"{TargetColon}  {Arn}")
        ' The procedure must return exactly one row, because Single throws on zero or several
        ' rows; its task_id identifies the task to poll.
        Dim taskid = source.ExecuteQuery(RenreVo).DataRows.Single.GetItem(Of Integer)("task_id")
        WaitTask(taskid, engine)
    End Sub

    Private ReadOnly Property Arn As String
        Get
            ' DirectCast throws if BakLocation does not parse to an AmazonS3FileLocation. For
            ' bucket b and key BAKS/db.bak, the result is arn:aws:s3:::b/BAKS/db.bak.
            Dim flocation = DirectCast(BakLocation.ToFileLocation, AmazonS3FileLocation)
            Dim bucket = flocation.Bucket.BucketName
            Dim key = flocation.Key.TrimSlashes
            Return $"arn:aws:s3:::{bucket}/{key}".NoTranslate
        End Get
    End Property

    Public ReadOnly Property RenreVo As String
        Get
            ' overwrite_S3_backup_file is always True, so running again with the same BakLocation
            ' replaces the existing object.
            Dim params = {GetParam("source_db_name", DatabaseName), GetParam("s3_arn_to_backup_to", Arn), GetParam("overwrite_S3_backup_file", True)}
            Return $"exec msdb.dbo.rds_backup_database {params.JoinComma};".NoTranslate
        End Get
    End Property

    Private Sub WaitTask(taskid As Integer, engine As EngineContext)
        Dim param = GetParam("task_id", taskid)
        Dim sql = $"exec msdb.dbo.rds_task_status {param};".NoTranslate
        Dim start = Date.Now
        Dim lifecycle As String
        Dim taskInfo As String
        Dim lastTaskInfoLineCount = 0
        Do
            CurrentProcess.Sleep(5)
            Dim dt = engine.Connection.ExecuteQuery(sql)
            lifecycle = dt.DataRows.Single.GetItem(Of String)("lifecycle")
            taskInfo = dt.DataRows.Single.GetItem(Of String)("task_info")
            For Each line As String In taskInfo.Lines.Skip(lastTaskInfoLineCount)
                Logger.WriteLine(line)
            Next
            lastTaskInfoLineCount = taskInfo.LinesCount
        Loop While lifecycle.IsIn("IN_PROGRESS", "CREATED")
        If lifecycle <> "SUCCESS" Then Throw New SydadexException($"{TheBackupStatusIsNotAsExpected} ({lifecycle})")
        Logger.WriteSuccess($"{DatabaseBackupCompletedSuccessfully} ({DatabaseName}).")
    End Sub

    Private Function GetParam(Of T)(name As String, value As T) As String
        Return $"@{name}={value.SydadexSerialize}"
    End Function

    Public Property Data As IQueryStatement Implements IHasDataProperty.Data

    Public Overrides ReadOnly Property ShortDescription As String
        Get
            If Data IsNot Nothing Then
                Return "BACKUP RDS DATABASES".NoTranslate
            Else
                Return $"BACKUP RDS DATABASE: {DatabaseName}".NoTranslate
            End If
        End Get
    End Property

    Public Property ParallelExecution As Boolean = False Implements IHasDataProperty.ParallelExecution
    Public Property MaxDegreeOfParallelism As Integer = 10 Implements IHasDataProperty.MaxDegreeOfParallelism

    Sub New()
    End Sub

    ''' <summary>
    ''' Each value comes from the row's column when that column exists, and from the parent
    ''' otherwise.
    ''' </summary>
    Public Sub New(parent As BackupAmazonRdsDatabaseAction, row As DataRow)
        SourceConnectionName = row.GetValueIfExistsColumn("SourceConnectionName", parent.SourceConnectionName)
        DatabaseName = row.GetValueIfExistsColumn("DatabaseName", parent.DatabaseName)
        BakLocation = row.GetValueIfExistsColumn("BakLocation", parent.BakLocation)
        ParallelExecution = row.GetValueIfExistsColumn("ParallelExecution", parent.ParallelExecution)
        MaxDegreeOfParallelism = row.GetValueIfExistsColumn("MaxDegreeOfParallelism", parent.MaxDegreeOfParallelism)
    End Sub
End Class
