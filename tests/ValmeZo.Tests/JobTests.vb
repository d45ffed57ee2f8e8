' Runs job actions against a live PostgreSQL server and a local S3 endpoint. Each test sets up its
' own uniquely named table, temporary folder or schema, and the tests that touch the database drop
' what they made in a Finally block. Job files are written as Sydadex text and then run in one of
' three ways: through a name found in JobsConfiguration, through an EXECUTE JOB action, or as File
' steps of a Group workflow. Results are checked by querying the table the jobs inserted into.
' Scalar opens a new connection for each query, so no connection state carries from one step to
' the next.
Imports System.IO
Imports ValmeZo
Imports Sydadex.Sql

''' <summary>
''' The jobs that run other jobs: EXECUTE JOB on a job found by name in JobsConfiguration (as Start does),
''' EXECUTE WORKFLOW over workflow steps (a .bat step runs as a command), EXPORT JOB's schema step, and the
''' session bucket's record on S3. PostgreSQL and moto are the servers .ci/run starts.
''' </summary>
Public Class JobTests

    ''' <summary>
    ''' Referencing a type from DralaZa loads that assembly once, before any test here runs, so its
    ''' PostgreSQL provider is present when DataProvider.Create looks for one.
    ''' </summary>
    Shared Sub New()
        Dim providers = GetType(DralaZa.DataProviderPostgreSql).Assembly
    End Sub

    ''' <summary>
    ''' Uses BACKEND_PG when it is set, or else a local server on port 54329, and puts only the
    ''' host, port, username and database into the POSTGRES CONNECTION text that Sydadex turns into
    ''' a data source.
    ''' </summary>
    Private Shared Function Postgres() As IDataSource
        Dim cs As New Npgsql.NpgsqlConnectionStringBuilder(If(Environment.GetEnvironmentVariable("BACKEND_PG"), "Host=127.0.0.1;Port=54329;Username=postgres;Database=postgres"))
        Return $"[POSTGRES CONNECTION] (Name='pg', Host='{cs.Host}', Port={cs.Port}, Username='{cs.Username}', [Database]='{cs.Database}')".SydadexDeserialize(Of IDataSource)()
    End Function

    ''' <summary>
    ''' Opens and disposes a connection for each call and returns the first column of the first row,
    ''' or Nothing when there are no rows, which is why CREATE, INSERT and DROP statements also go
    ''' through it.
    ''' </summary>
    Private Shared Function Scalar(ds As IDataSource, sql As String) As Object
        Using cn = DataProvider.Create(ds).OpenConnection()
            Using cmd = cn.CreateCommand()
                cmd.CommandText = sql
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' The N format writes the Guid as 32 hex digits with no dashes, so the prefix vz_job gives
    ''' vz_job_ followed by 32 hex digits, a name that is valid unquoted and unique to this run.
    ''' </summary>
    Private Shared Function PgTable(pg As IDataSource, prefix As String) As String
        Dim table = $"{prefix}_{Guid.NewGuid:N}"
        Scalar(pg, $"CREATE TABLE {table} (n INT)")
        Return table
    End Function

    ''' <summary>
    ''' Overwrites any file of the same name and returns the full path, which the tests then
    ''' register or use as workflow steps.
    ''' </summary>
    Private Shared Function JobFile(dir As DirectoryInfo, name As String, sdl As String) As String
        Dim file = Path.Combine(dir.FullName, name)
        IO.File.WriteAllText(file, sdl)
        Return file
    End Function

    <Fact>
    Public Sub ExecuteJob_RunsTheActionOfTheJobFoundByName()
        Dim pg = Postgres()
        Dim target = PgTable(pg, "vz_job")
        Dim dir = Directory.CreateTempSubdirectory("vzjobs")
        Dim job = JobFile(dir, "nightly.job", $"[EXECUTE SQL] (Code=(INSERT INTO {target} (n) VALUES (5);))")
        ' The configuration folder is pointed at the temporary one before RegisteredJobs is
        ' assigned, so the registration is stored there.
        Config.Machine.UseMachineConfiguration = True
        Config.Machine.ConfigurationDirectory = dir
        JobsConfiguration.RegisteredJobs = {New RegisteredJob With {.Name = "Nightly", .File = New FileInfo(job).ToFileLocation}}
        Try
            ' The job was registered as Nightly but is looked up as nightly, so this only passes
            ' if the lookup ignores case.
            Dim found = JobsConfiguration.GetJobByName("nightly").File
            ' Builds EXECUTE JOB from the full path of the file found, and invoking it runs that
            ' file's INSERT on pg, so the sum is 5.
            Dim action = $"[EXECUTE JOB] ([File]=FILE '{found.TryToFileInfo.FullName}')".SydadexDeserialize(Of EngineAction)()
            action.Invoke(New EngineContext With {.Connection = pg})

            Assert.Equal(5, Convert.ToInt32(Scalar(pg, $"select sum(n) from {target}")))
        Finally
            Scalar(pg, $"drop table if exists {target}")
        End Try
    End Sub

    <Fact>
    Public Sub ExecuteWorkflow_RunsItsStepsAndReportsTheErrorsItContinuedOn()
        Dim pg = Postgres()
        Dim target = PgTable(pg, "vz_wf")
        Dim dir = Directory.CreateTempSubdirectory("vzjobs")
        Dim first = JobFile(dir, "first.job", $"[EXECUTE SQL] (Code=(INSERT INTO {target} (n) VALUES (1);))")
        Dim failing = JobFile(dir, "failing.job", "[EXECUTE SQL] (Code=(INSERT INTO vz_no_such_table (n) VALUES (2);))")
        Dim last = JobFile(dir, "last.job", $"[EXECUTE SQL] (Code=(INSERT INTO {target} (n) VALUES (3);))")
        ' Each job file becomes a File step, and with OnErrorContinue the insert into a missing
        ' table does not stop the group.
        Dim steps = {first, failing, last}.Select(Function(f) New Workflow(WorkflowType.File) With {.Path = f, .ErrorMode = ErrorMode.OnErrorContinue}).ToList
        Try
            ' As the program runs a group of steps (NodeWorkflowFile.ExecuteFromHere).
            Dim wf As New ExecuteWorkflowAction(New Workflow(WorkflowType.Group) With {.WorkflowItems = steps})
            ' All three steps run and the exception comes only at the end, leaving rows 1 and 3,
            ' which string_agg ordered by n reads as "1,3".
            Assert.Throws(Of FinishedWithErrorsException)(Sub() wf.Invoke(New EngineContext With {.Connection = pg}))
            Assert.Equal("1,3", CStr(Scalar(pg, $"select string_agg(n::text, ',' order by n) from {target}")))

            ' Stopping on error: the step after the failing one does not run.
            Scalar(pg, $"delete from {target}")
            ' The same step objects are switched to OnErrorStop and reused in a new group: step
            ' one inserts 1, step two fails, and step three never runs, leaving "1".
            steps.ForEach(Sub(s) s.ErrorMode = ErrorMode.OnErrorStop)
            Dim stopping As New ExecuteWorkflowAction(New Workflow(WorkflowType.Group) With {.WorkflowItems = steps})
            Assert.ThrowsAny(Of Exception)(Sub() stopping.Invoke(New EngineContext With {.Connection = pg}))
            Assert.Equal("1", CStr(Scalar(pg, $"select string_agg(n::text, ',' order by n) from {target}")))
        Finally
            Scalar(pg, $"drop table if exists {target}")
        End Try
    End Sub

    <Fact>
    Public Sub RunCommand_ABatchFileStepOfAWorkflowRunsAsAShellCommand()
        ' A .bat step becomes a SHELL COMMAND on that file (CronoDeserializeAction); here a harmless shell script.
        Dim dir = Directory.CreateTempSubdirectory("vzjobs")
        Dim mark = Path.Combine(dir.FullName, "mark.txt")
        ' A POSIX shell script saved with a .bat name; SetUnixFileMode marks it executable and is
        ' not supported on Windows, so this test needs a Unix host.
        Dim bat = JobFile(dir, "step.bat", $"#!/bin/sh{vbLf}echo ran > '{mark}'{vbLf}")
        File.SetUnixFileMode(bat, UnixFileMode.UserRead Or UnixFileMode.UserWrite Or UnixFileMode.UserExecute)

        Dim wf As New ExecuteWorkflowAction(New Workflow(WorkflowType.Group) With {.WorkflowItems = {New Workflow(WorkflowType.File) With {.Path = bat}}.ToList})
        ' No connection is set, because the step runs a command rather than SQL.
        wf.Invoke(New EngineContext)

        ' Trim removes the newline that echo writes.
        Assert.Equal("ran", File.ReadAllText(mark).Trim)
    End Sub

    <Fact>
    Public Sub SessionBucket_WritesTheSessionRecordInTheMonthFolderOfTheBucket()
        ' The bucket's client takes the AWS_ENDPOINT_URL setting: moto, as .ci/run starts it.
        If Environment.GetEnvironmentVariable("AWS_ENDPOINT_URL") Is Nothing Then Environment.SetEnvironmentVariable("AWS_ENDPOINT_URL", "http://127.0.0.1:54330")
        ' Each credential is set only when it is absent, so values already in the environment win
        ' over the test ones.
        For Each setting In {("AWS_ACCESS_KEY_ID", "test"), ("AWS_SECRET_ACCESS_KEY", "test"), ("AWS_REGION", "us-east-1")}
            If Environment.GetEnvironmentVariable(setting.Item1) Is Nothing Then Environment.SetEnvironmentVariable(setting.Item1, setting.Item2)
        Next
        ' The test goes on only when the endpoint is on the local host.
        Assert.StartsWith("http://127.0.0.1:", Environment.GetEnvironmentVariable("AWS_ENDPOINT_URL"))
        ' Path-style addressing puts the bucket name in the URL path instead of the host name, as
        ' an endpoint given by IP address requires.
        Using s3 As New Amazon.S3.AmazonS3Client(New Amazon.S3.AmazonS3Config With {.ServiceURL = Environment.GetEnvironmentVariable("AWS_ENDPOINT_URL"), .ForcePathStyle = True})
            s3.PutBucketAsync("app-sessions").GetAwaiter.GetResult()
            ' Keys are listed under the current year and month, six digits followed by a slash,
            ' which is where the record is expected.
            Dim prefix = Date.Now.ToString("yyyyMM") & "/"
            ' S3Objects can be Nothing when nothing sits under the prefix, so before can be
            ' Nothing and is treated as zero below.
            Dim before = s3.ListObjectsV2Async(New Amazon.S3.Model.ListObjectsV2Request With {.BucketName = "app-sessions", .Prefix = prefix}).GetAwaiter.GetResult().S3Objects?.Count

            SessionBucket.WriteSessionInfo()

            ' Written in the background: waits for the new record.
            Dim keys As List(Of String) = Nothing
            ' Polls up to 50 times, 200 ms apart (about 10 seconds), until the listing holds more
            ' keys than it did before the write.
            For i = 1 To 50
                keys = s3.ListObjectsV2Async(New Amazon.S3.Model.ListObjectsV2Request With {.BucketName = "app-sessions", .Prefix = prefix}).GetAwaiter.GetResult().S3Objects?.Select(Function(o) o.Key).ToList
                If keys IsNot Nothing AndAlso keys.Count > If(before, 0) Then Exit For
                Threading.Thread.Sleep(200)
            Next
            Assert.Contains(keys, Function(k) k.EndsWith(".txt"))
        End Using
    End Sub

    <Fact>
    Public Sub ExportJob_CreatesItsTargetSchemaAndNeedsOne()
        Dim pg = Postgres()
        Dim schema = $"vz_export_{Guid.NewGuid:N}"
        Try
            ' With SchemaTarget set, the export job creates that schema; the random name keeps
            ' runs apart.
            Dim action = $"[EXPORT JOB] (Name='export', SchemaTarget='{schema}')".SydadexDeserialize(Of EngineAction)()
            action.Invoke(New EngineContext With {.Connection = pg})
            Assert.Equal(1L, Convert.ToInt64(Scalar(pg, $"select count(*) from information_schema.schemata where schema_name = '{schema}'")))

            ' The same action without SchemaTarget must fail.
            Dim noSchema = "[EXPORT JOB] (Name='export')".SydadexDeserialize(Of EngineAction)()
            Assert.ThrowsAny(Of Exception)(Sub() noSchema.Invoke(New EngineContext With {.Connection = pg}))
        Finally
            Scalar(pg, $"drop schema if exists {schema}")
        End Try
    End Sub

End Class
