' Drives DralaZa's actions, data providers, views and release planning end to end against local
' back ends: fresh temporary folders, DuckDB files, the PostgreSQL server of PgConnectionString,
' the moto endpoint that UseMoto puts into the environment, and an in-process HTTP server. The
' private helpers are the shared plumbing: TempDirectory and WriteParquet make inputs, Postgres
' and PgScalar point the program and the test at the same database, and MotoEC2 and SeedMoto fill
' moto before a view reads it. PostgreSQL tables, queues, buckets and release names carry a GUID
' fragment, because these back ends are shared and objects from earlier runs stay there. The
' variables UseMoto sets and Config.Common.BakDirectory are process-wide and stay set once a test
' sets them.
Imports System.IO
Imports Amazon.EC2
Imports Amazon.EC2.Model
Imports DuckDB.NET.Data
Imports LibGit2Sharp
Imports Parquet.Schema
Imports Parquet.Serialization
Imports DralaZa
Imports ValmeZo
Imports Sydadex.Sql

''' <summary>
''' DralaZa's jobs through its own classes as the program joins them. The database tests use DuckDB (in process) and the
''' PostgreSQL of BACKEND_PG (.ci/run starts it); the AWS ones the moto server of .ci/run. Config.Common is shared by the
''' run: the classes that set it run in one collection.
''' </summary>
<Xunit.Collection("Config.Common")>
Public Class DralaZaTests

    ''' <summary>
    ''' Each call makes a new, uniquely named folder under the system temp path, so no test sees
    ''' another test's files.
    ''' </summary>
    Private Shared Function TempDirectory() As DirectoryInfo
        Return Directory.CreateTempSubdirectory("dralaza-")
    End Function

    ''' <summary>A Parquet file of two rows (id, product) written with Parquet.Net.</summary>
    Private Shared Function WriteParquet(dir As DirectoryInfo) As String
        Dim parquetFile = Path.Combine(dir.FullName, "sales.parquet")
        Dim schema As New ParquetSchema(New DataField(Of Integer)("id"), New DataField(Of String)("product"))
        Dim rows As New List(Of IDictionary(Of String, Object)) From {
            New Dictionary(Of String, Object) From {{"id", 1}, {"product", "pen"}},
            New Dictionary(Of String, Object) From {{"id", 2}, {"product", "ink"}}}
        Using fs = File.Create(parquetFile)
            ' The async serializer is awaited by blocking inside the Using, so the file stream is
            ' written out and closed before the path is handed to the importer.
            ParquetSerializer.SerializeUntypedAsync(rows, schema, fs).GetAwaiter.GetResult()
        End Using
        Return parquetFile
    End Function

    <Fact>
    Public Sub ImportParquet_LoadsTheFileIntoADuckDbTable()
        Dim dir = TempDirectory()
        Dim parquetFile = WriteParquet(dir)
        Dim db = Path.Combine(dir.FullName, "target.duckdb")
        ' Nothing in the test creates the DuckDB file before the action runs. The test then reads
        ' the file back through its own DuckDBConnection.
        Dim engine As New EngineContext With {.Connection = New DatasourceDuckDb With {.File = db}}

        engine.Execute(New ImportParquetAction With {.SourceLocation = parquetFile, .TableName = "sales"})

        Using cnn As New DuckDBConnection($"Data Source={db}")
            cnn.Open()
            Using cmd = cnn.CreateCommand
                ' ORDER BY id inside string_agg fixes the order, whatever order the table keeps
                ' the rows in: id 1 pen and id 2 ink give "pen,ink".
                cmd.CommandText = "SELECT string_agg(product, ',' ORDER BY id) FROM sales"
                Assert.Equal("pen,ink", CStr(cmd.ExecuteScalar()))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ImportParquet_LoadsTheFileIntoAPostgreSqlTable()
        Dim parquetFile = WriteParquet(TempDirectory())
        ' A random eight-hex-digit suffix keeps this table apart from those of other runs on the
        ' shared server. The Finally drops it even when the assertion fails.
        Dim table = "sales_" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim engine As New EngineContext With {.Connection = Postgres()}

        engine.Execute(New ImportParquetAction With {.SourceLocation = parquetFile, .TableName = table})

        Try
            Assert.Equal("pen,ink", CStr(PgScalar($"SELECT string_agg(product, ',' ORDER BY id) FROM {table}")))
        Finally
            PgScalar($"DROP TABLE IF EXISTS {table}")
        End Try
    End Sub

    <Fact>
    Public Sub ExcelTarget_WritesTheTablesThatTheWorkbookReadsBack()
        Dim xlsx As New FileInfo(Path.Combine(TempDirectory().FullName, "report.xlsx"))
        Dim dt As New DataTable("Sales")
        dt.Columns.Add("Product", GetType(String))
        ' Units is Double, so the values 3 and 5 read back and summed compare with 8.0 as a
        ' Double.
        dt.Columns.Add("Units", GetType(Double))
        dt.Rows.Add("pen", 3)
        dt.Rows.Add("ink", 5)
        Dim ds As New DataSet
        ds.Tables.Add(dt)

        ' VB needs Call to begin a statement with a New expression. The DataSet's one table is
        ' named Sales, and that is the name the next line reads back.
        Call New ExcelFileTarget With {.Location = xlsx.ToFileLocation}.SaveDataset(ds)

        Dim read = xlsx.ReadExcelTable("Sales")
        Assert.Equal({"pen", "ink"}, read.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Product"))))
        Assert.Equal(8.0, read.Rows.Cast(Of DataRow).Sum(Function(r) CDbl(r("Units"))))
    End Sub

    <Fact>
    Public Sub GitLocalFile_ReadsTheFileOfTheBranchInTheMirror()
        Dim bak = TempDirectory()
        Config.Common.BakDirectory = bak
        Dim mirror = Path.Combine(bak.FullName, ".gh-mirror", "acme", "site.git")
        ' A bare repository has no working tree, so the file is committed straight through the
        ' object database. A blob, a tree holding it at docs/a.txt, and a commit with no parents
        ' are built, and refs/heads/main is pointed at that commit.
        Repository.Init(mirror, isBare:=True)
        Using repo As New Repository(mirror)
            Dim blob = repo.ObjectDatabase.CreateBlob(New MemoryStream(Text.Encoding.UTF8.GetBytes("hello")))
            Dim tree As New TreeDefinition
            tree.Add("docs/a.txt", blob, Mode.NonExecutableFile)
            Dim who As New Signature("test", "test@example.com", DateTimeOffset.Now)
            Dim commit = repo.ObjectDatabase.CreateCommit(who, who, "first", repo.ObjectDatabase.CreateTree(tree), {}, False)
            repo.Refs.Add("refs/heads/main", commit.Id)
        End Using

        Dim file As New GitLocalFileLocation("gitlocal://acme.site.main/docs/a.txt")

        Assert.True(file.Exists)
        Assert.Equal("hello", file.ReadAllText)
        ' docs/b.txt is not in the tree of the branch, so Exists must be False for it.
        Assert.False(New GitLocalFileLocation("gitlocal://acme.site.main/docs/b.txt").Exists)
    End Sub

    ''' <summary>
    ''' AWS calls go to the account of the AWS settings: the local moto server .ci/run starts (AWS_ENDPOINT_URL,
    ''' AWS_ACCESS_KEY_ID/SECRET, AWS_REGION); the same address and test account when they are not set.
    ''' </summary>
    Private Shared Function UseMoto() As String
        ' Only variables that are unset or empty get the default, so values exported by the CI run
        ' win. The changes hold for the whole process, and the RDS and release tests call this
        ' only for that effect, before building their actions.
        For Each setting In {("AWS_ENDPOINT_URL", "http://127.0.0.1:54330"), ("AWS_ACCESS_KEY_ID", "test"), ("AWS_SECRET_ACCESS_KEY", "test"), ("AWS_REGION", "us-east-1")}
            If String.IsNullOrEmpty(Environment.GetEnvironmentVariable(setting.Item1)) Then Environment.SetEnvironmentVariable(setting.Item1, setting.Item2)
        Next
        Return Environment.GetEnvironmentVariable("AWS_ENDPOINT_URL")
    End Function

    Private Shared Function MotoEC2() As AmazonEC2Client
        ' ServiceURL points the client at moto. AuthenticationRegion gives the signing region,
        ' which cannot be read from a custom URL.
        Return New AmazonEC2Client(New Amazon.Runtime.BasicAWSCredentials("test", "test"),
                                   New AmazonEC2Config With {.ServiceURL = UseMoto(), .AuthenticationRegion = "us-east-1"})
    End Function

    <Fact>
    Public Sub AwsViews_ListTheVpcsAndTheirTags()
        Dim seed = MotoEC2()
        ' moto can hold other VPCs too, such as its default one and those of earlier runs. The
        ' checks below therefore find this VPC by id with Contains rather than counting rows.
        Dim vpcId = seed.CreateVpcAsync(New CreateVpcRequest With {.CidrBlock = "10.20.0.0/16"}).GetAwaiter.GetResult.Vpc.VpcId
        seed.CreateTagsAsync(New CreateTagsRequest With {.Resources = New List(Of String) From {vpcId},
                                                         .Tags = New List(Of Amazon.EC2.Model.Tag) From {New Amazon.EC2.Model.Tag("team", "data")}}).GetAwaiter.GetResult()

        Dim vpcs = New EC2VpcsSydadexView().Table(Nothing)
        Dim tags = New EC2TagsSydadexView().Table(Nothing)

        Assert.Contains(vpcs.Rows.Cast(Of DataRow), Function(r) CStr(r("VpcId")) = vpcId AndAlso CStr(r("CidrBlock")) = "10.20.0.0/16")
        Assert.Contains(tags.Rows.Cast(Of DataRow), Function(r) CStr(r("ResourceId")) = vpcId AndAlso CStr(r("Key")) = "team" AndAlso CStr(r("Value")) = "data")
    End Sub

    <Fact>
    Public Sub SqsQueue_GivesBackTheEnqueuedMessageUntilItIsDeleted()
        Dim endpoint = UseMoto()
        Dim sqs As New Amazon.SQS.AmazonSQSClient(New Amazon.Runtime.BasicAWSCredentials("test", "test"),
                                                  New Amazon.SQS.AmazonSQSConfig With {.ServiceURL = endpoint, .AuthenticationRegion = "us-east-1"})
        ' A new queue per run means the message read back can only be the one enqueued here.
        Dim url = sqs.CreateQueueAsync("jobs-" & Guid.NewGuid.ToString("N")).GetAwaiter.GetResult.QueueUrl
        Dim queue As New AmazonQueueSQS(New Uri(url), New AmazonKey With {.AccessKey = "test", .SecretKey = "test"})

        ' EnqueueText gives the HTTP status of the send, and OK means the queue accepted it.
        Assert.Equal(Net.HttpStatusCode.OK, queue.EnqueueText("run job 7"))
        Dim message = queue.GetMessage
        Assert.Equal("run job 7", message.Body)
        queue.Delete(message)

        ' After Delete the new queue is empty, so GetMessage gives Nothing.
        Assert.Null(queue.GetMessage)
    End Sub

    ''' <summary>The PostgreSQL of BACKEND_PG (.ci/run: Host=127.0.0.1;Port=54329;Username=postgres;Database=postgres).</summary>
    Private Shared Function PgConnectionString() As String
        Dim cs = Environment.GetEnvironmentVariable("BACKEND_PG")
        ' An unset or empty BACKEND_PG falls back to the default address.
        Return If(String.IsNullOrEmpty(cs), "Host=127.0.0.1;Port=54329;Username=postgres;Database=postgres", cs)
    End Function

    Private Shared Function Postgres() As DataSourcePostgreSql
        ' The Npgsql builder parses the string and each part is copied. This keeps the program's
        ' data source on the same server and database that PgScalar queries.
        Dim b As New Npgsql.NpgsqlConnectionStringBuilder(PgConnectionString())
        Return New DataSourcePostgreSql With {.Host = b.Host, .Port = b.Port, .Database = b.Database, .Username = b.Username, .Password = b.Password}
    End Function

    ''' <summary>
    ''' Each call opens its own connection and gives the first column of the first row. For CREATE,
    ''' DROP and insert statements the value is not used.
    ''' </summary>
    Private Shared Function PgScalar(sql As String) As Object
        Using cnn As New Npgsql.NpgsqlConnection(PgConnectionString())
            cnn.Open()
            Using cmd As New Npgsql.NpgsqlCommand(sql, cnn)
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' The provider of a data source is found by its mark (DataProvider.Create) among the types of the loaded assemblies:
    ''' DralaZa.dll is loaded first as the program loads a plug-in (FileInfo.LoadAssembly), then the provider runs a
    ''' statement, bulk-loads two rows and reads them back.
    ''' </summary>
    Private Shared Sub QueryAndBulkLoad(ds As Sydadex.Sql.IDataSource, providerName As String)
        Call New FileInfo(Path.Combine(AppContext.BaseDirectory, "DralaZa.dll")).LoadAssembly()
        Dim provider = DataProvider.Create(ds)
        ' Comparing the full type name proves that the mark picked the intended provider type, not
        ' just any provider.
        Assert.Equal(providerName, provider.GetType.FullName)

        Dim table = "dz_" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim rows As New DataTable
        rows.Columns.Add("id", GetType(Integer))
        rows.Columns.Add("name", GetType(String))
        rows.Rows.Add(1, "pen")
        rows.Rows.Add(2, "ink")
        Using cnn = provider.OpenConnection(), cmd = provider.NewCommand()
            cmd.Connection = cnn
            ' The table is made before the Try, so the DROP in the Finally only runs once the
            ' table exists. INTEGER and VARCHAR(20) are accepted by both DuckDB and PostgreSQL, so
            ' one statement serves both providers.
            cmd.CommandText = $"CREATE TABLE {table} (id INTEGER, name VARCHAR(20))"
            cmd.ExecuteNonQuery()
        End Using
        Try
            ' CreateDataReader streams the two DataTable rows into the bulk copy, together with
            ' the table's identifier and a new EngineContext on the same data source.
            Dim loaded = provider.ExecuteBulkCopy(rows.CreateDataReader, table.ToIdentifier, 30, New EngineContext With {.Connection = ds})

            ' The count of loaded rows is a Long, so 2L is compared. The SELECT then checks that
            ' both rows landed, in id order.
            Assert.Equal(2L, loaded)
            Using cnn = provider.OpenConnection(), cmd = provider.NewCommand()
                cmd.Connection = cnn
                cmd.CommandText = $"SELECT string_agg(name, ',' ORDER BY id) FROM {table}"
                Assert.Equal("pen,ink", CStr(cmd.ExecuteScalar()))
            End Using
        Finally
            Using cnn = provider.OpenConnection(), cmd = provider.NewCommand()
                cmd.Connection = cnn
                cmd.CommandText = $"DROP TABLE {table}"
                cmd.ExecuteNonQuery()
            End Using
        End Try
    End Sub

    <Fact>
    Public Sub DuckDbProvider_RunsAQueryAndABulkLoad()
        QueryAndBulkLoad(New DatasourceDuckDb With {.File = Path.Combine(TempDirectory().FullName, "p.duckdb")}, "DralaZa.DataProviderDuckDb")
    End Sub

    <Fact>
    Public Sub PostgreSqlProvider_RunsAQueryAndABulkLoad()
        QueryAndBulkLoad(Postgres(), "DralaZa.DataProviderPostgreSql")
    End Sub

    <Fact>
    Public Sub AwsViews_ListTheInstancesSecurityGroupsAndBuckets()
        Dim ec2 = MotoEC2()
        ' Any image moto serves will do, so the first is used. MinCount and MaxCount of 1 make
        ' Single find exactly one instance in the reservation.
        Dim imageId = ec2.DescribeImagesAsync(New DescribeImagesRequest).GetAwaiter.GetResult.Images.First.ImageId
        Dim instanceId = ec2.RunInstancesAsync(New RunInstancesRequest With {.ImageId = imageId, .MinCount = 1, .MaxCount = 1, .InstanceType = InstanceType.T2Micro}).
            GetAwaiter.GetResult.Reservation.Instances.Single.InstanceId
        Dim groupName = "sg-" & Guid.NewGuid.ToString("N").Substring(0, 8)
        ec2.CreateSecurityGroupAsync(New CreateSecurityGroupRequest With {.GroupName = groupName, .Description = "views"}).GetAwaiter.GetResult()
        Dim bucket = "dz-" & Guid.NewGuid.ToString("N").Substring(0, 12)
        ' ForcePathStyle puts the bucket name in the URL path, because a local endpoint at an IP
        ' address cannot take the bucket as a host-name prefix.
        Dim s3 As New Amazon.S3.AmazonS3Client(New Amazon.Runtime.BasicAWSCredentials("test", "test"),
                                               New Amazon.S3.AmazonS3Config With {.ServiceURL = UseMoto(), .ForcePathStyle = True, .AuthenticationRegion = "us-east-1"})
        s3.PutBucketAsync(bucket).GetAwaiter.GetResult()

        Dim instances = New EC2InstancesSydadexView().Table(Nothing)
        Dim groups = New EC2SecurityGroupsSydadexView().Table(Nothing)
        Dim buckets = New S3BucketsCronoView().Table(Nothing)

        ' The test expects moto to report the new instance as running. The group and the bucket
        ' are found by their unique names among whatever else moto holds.
        Assert.Contains(instances.Rows.Cast(Of DataRow), Function(r) CStr(r("InstanceId")) = instanceId AndAlso CStr(r("StateName")) = "running")
        Assert.Contains(groups.Rows.Cast(Of DataRow), Function(r) CStr(r("GroupName")) = groupName AndAlso CStr(r("Description")) = "views")
        Assert.Contains(buckets.Rows.Cast(Of DataRow), Function(r) CStr(r("BucketName")) = bucket)
    End Sub

    ''' <summary>A call to moto in the service's own protocol, to give it what the views then read.</summary>
    Private Shared Sub SeedMoto(service As String, path As String, body As String, contentType As String)
        Using http As New Net.Http.HttpClient, content As New Net.Http.StringContent(body, Text.Encoding.UTF8, contentType)
            ' moto serves every service on one address, and IAM and Elastic Beanstalk share the
            ' path /. The service name in the credential scope of this header tells moto which
            ' service the request is for.
            http.DefaultRequestHeaders.TryAddWithoutValidation("Authorization", $"AWS4-HMAC-SHA256 Credential=test/20260101/us-east-1/{service}/aws4_request, SignedHeaders=host, Signature=0")
            http.PostAsync(UseMoto().TrimEnd("/"c) & path, content).GetAwaiter.GetResult().EnsureSuccessStatusCode()
        End Using
    End Sub

    ''' <summary>
    ''' The aws.* views of the services with no served SDK (IAM, Route 53, Elastic Beanstalk: the stubs/AwsServices clients)
    ''' named in a query: the engine finds each view by its name and leaves its table for the bulk load that runs before
    ''' the query (that load is SQL Server's); the table gives what moto holds.
    ''' </summary>
    <Fact>
    Public Sub AwsViewsOnStandIns_GiveWhatTheServiceHolds()
        Dim name = "dz-" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim form = "application/x-www-form-urlencoded"
        ' IAM and Elastic Beanstalk take query-protocol forms with Action and Version fields,
        ' while Route 53 takes REST XML at its versioned path. The hosted zone name ends in a dot,
        ' which the hosted_zones check expects back.
        SeedMoto("iam", "/", $"Action=CreateUser&UserName={name}&Version=2010-05-08", form)
        SeedMoto("elasticbeanstalk", "/", $"Action=CreateApplication&ApplicationName={name}&Version=2010-12-01", form)
        SeedMoto("route53", "/2013-04-01/hostedzone", $"<CreateHostedZoneRequest xmlns=""https://route53.amazonaws.com/doc/2013-04-01/""><Name>{name}.test.</Name><CallerReference>{name}</CallerReference></CreateHostedZoneRequest>", "application/xml")
        Call New FileInfo(Path.Combine(AppContext.BaseDirectory, "DralaZa.dll")).LoadAssembly()
        Dim ds As New DatasourceDuckDb With {.File = Path.Combine(TempDirectory().FullName, "aws.duckdb")}
        Dim viewRows = Function(sql As String)
                           Dim engine As New EngineContext With {.Connection = ds}
                           ' Transpile only plans, so the query is never run. Single fails unless
                           ' exactly one bulk is pending, and that bulk's view table is built on
                           ' the spot with a TranspileContext over the same engine.
                           Call New QueryExecutionAction(ds, sql).Transpile(engine)
                           Return engine.PendingBulks.Single.Table.Table(New TranspileContext With {.EngineContext = engine}).Rows.Cast(Of DataRow)
                       End Function

        ' The SELECT names only UserName, yet the row also holds Arn, because the view's whole
        ' table is read, not the query's projection.
        Assert.Contains(viewRows("SELECT UserName FROM aws.users"), Function(r) CStr(r("UserName")) = name AndAlso CStr(r("Arn")).EndsWith("user/" & name))
        Assert.Contains(viewRows("SELECT * FROM aws.elastic_beanstalk_applications"), Function(r) CStr(r("ApplicationName")) = name AndAlso CStr(r("ApplicationArn")).EndsWith("application/" & name))
        Assert.Contains(viewRows("SELECT Name FROM aws.hosted_zones"), Function(r) CStr(r("Name")) = name & ".test." AndAlso CStr(r("CallerReference")) = name)
    End Sub

    <Fact>
    Public Sub RdsBackup_BuildsTheRequestOfEachDatabaseBackup()
        UseMoto()
        Dim all As New BackupAmazonRdsAction With {.Bucket = "baks", .BakDate = New Date(2026, 3, 5)}
        ' GetBackupPath gives the object path for the database sales. The check expects it to
        ' begin with BAKS/AMAZON RDS followed by the year and two-digit month of BakDate.
        Dim path = CStr(all.GetBackupPath("sales"))
        Dim one As New BackupAmazonRdsDatabaseAction With {.DatabaseName = "sales", .BakLocation = $"s3://baks/{path}"}

        Dim request = one.RenreVo

        Assert.StartsWith("BAKS/AMAZON RDS 202603/", path)
        Assert.StartsWith("exec msdb.dbo.rds_backup_database ", request)
        Assert.Contains("@source_db_name='sales'", request)
        Assert.Contains($"@s3_arn_to_backup_to='arn:aws:s3:::baks/{path}'", request)
        Assert.Contains("@overwrite_S3_backup_file=", request)
    End Sub

    ''' <summary>
    ''' A release in NuGet mode of a small SDK project in a temporary folder: the pipeline plans version, build, combine,
    ''' package, copy and the two uploads to the company bucket, and its first step writes the version into the project.
    ''' </summary>
    <Fact>
    Public Sub ReleasePipeline_PlansTheStepsAndWritesTheVersionIntoTheProject()
        UseMoto()
        Dim dir = TempDirectory()
        Dim project As New FileInfo(Path.Combine(dir.FullName, "Tiny", "Tiny.vbproj"))
        project.Directory.Create()
        File.WriteAllText(project.FullName,
            "<Project Sdk=""Microsoft.NET.Sdk""><PropertyGroup><AssemblyName>Tiny</AssemblyName><TargetFramework>net10.0</TargetFramework>" &
            "<Description>Tiny tool</Description></PropertyGroup></Project>")
        Dim company As New FileInfo(Path.Combine(dir.FullName, "company.sdl"))
        ' The company configuration is written out as an SDL file because CompanyConfiguration
        ' takes a file, not an object.
        File.WriteAllText(company.FullName, ExtensionesDeObject_Sql.SydadexSerialize(New CompanyDeployConfiguration With {
            .BucketName = "releases", .BuildDirectory = dir.CreateSubdirectory("build")}))
        Dim release As New ReleaseProjectAction With {.ProjectFile = project, .CompanyConfiguration = company, .ReleaseName = "Tiny",
            .ReleaseMode = ReleaseMode.Nuget, .IsInitialRelease = True, .Version = New System.Version(1, 2, 3)}

        ' SubActions only plans the steps. Nothing runs until the first step is executed below, so
        ' no build, upload or deploy happens in this test.
        Dim steps = release.SubActions.ToList

        ' The order is checked in full. SquirrelVersionAction is planned twice, before and after
        ' MsBuildAction.
        Assert.Equal({"SquirrelVersionAction", "MsBuildAction", "SquirrelVersionAction", "SquirrelCombineAction", "SquirrelNugetAction",
                      "CopyAction", "SquirrelUploadS3Action", "SquirrelUploadReleasesAction", "CreateGitVersionTagAction",
                      "SquirrelUpdateDeploydatabase", "DeployToLocalPublicAction", "DeployFirebaseAction"}, steps.Select(Function(s) s.GetType.Name))
        ' The pattern accepts the bucket either as a host prefix (releases.) or as the first path
        ' part (releases/), followed by updates/Tiny with or without a trailing slash.
        Assert.Matches("releases[./].*updates/Tiny/?$", release.UpdatesUri.ToString)
        ' Only the first planned step runs, and it must write Version 1.2.3 into the project file.
        Call New EngineContext().Execute(steps.First)
        Assert.Contains("<Version>1.2.3</Version>", File.ReadAllText(project.FullName))
    End Sub

    ''' <summary>
    ''' The MSI release plans its WiX step, and the installer source it writes holds the release: version, company, upgrade
    ''' code, a component per file of the combine directory, the registry values and the document extensions on the program.
    ''' </summary>
    <Fact>
    Public Sub MsiRelease_WritesTheInstallerSourceOfTheRelease()
        UseMoto()
        Dim dir = TempDirectory()
        Dim project As New FileInfo(Path.Combine(dir.FullName, "Tiny", "Tiny.vbproj"))
        project.Directory.Create()
        File.WriteAllText(project.FullName,
            "<Project Sdk=""Microsoft.NET.Sdk""><PropertyGroup><AssemblyName>Tiny</AssemblyName><OutputType>WinExe</OutputType>" &
            "<TargetFramework>net10.0</TargetFramework><Company>Acme</Company><Description>Tiny tool</Description></PropertyGroup></Project>")
        Dim company As New FileInfo(Path.Combine(dir.FullName, "company.sdl"))
        File.WriteAllText(company.FullName, ExtensionesDeObject_Sql.SydadexSerialize(New CompanyDeployConfiguration With {
            .BucketName = "releases", .BuildDirectory = dir.CreateSubdirectory("build")}))
        ' The combine folder is build/Tiny/combine under the configuration's BuildDirectory. It
        ' holds Tiny.exe at its top and Tiny.Core.dll in lib, so the installer must pick up files
        ' of the sub-folder too.
        Dim combine = Directory.CreateDirectory(Path.Combine(dir.FullName, "build", "Tiny", "combine", "lib"))
        File.WriteAllText(Path.Combine(combine.Parent.FullName, "Tiny.exe"), "exe")
        File.WriteAllText(Path.Combine(combine.FullName, "Tiny.Core.dll"), "dll")
        ' The "B" format gives the GUID in braces. Upper-cased, it is compared verbatim with the
        ' UpgradeCode attribute.
        Dim upgradeCode = Guid.NewGuid.ToString("B").ToUpperInvariant
        Dim release As New ReleaseProjectAction With {.ProjectFile = project, .CompanyConfiguration = company, .ReleaseName = "Tiny",
            .ReleaseMode = ReleaseMode.MSI, .UpgradeCode = upgradeCode, .MachineWideMsi = True, .IsInitialRelease = True,
            .Version = New System.Version(1, 2, 3),
            .Keys = New List(Of WixRegistryKey) From {New WixRegistryKey With {.Root = "HKLM", .Key = "Software\Acme\Tiny", .Name = "Path", .Value = "[INSTALLFOLDER]"}},
            .DocumentExtensions = {New DocumentExtension With {.Extension = ".tiny", .Description = "Tiny document"}}}

        Dim msi = release.SubActions.OfType(Of CreateMsiAction).Single
        Dim wix = msi.WixSource
        Dim ns As XNamespace = "http://schemas.microsoft.com/wix/2006/wi"
        Dim product = wix.Root.Element(ns + "Product")

        Assert.Equal("Tiny-1.2.3-full.msi", msi.MsiFile.Name)
        Assert.Equal("1.2.3", product.Attribute("Version").Value)
        Assert.Equal("Acme", product.Attribute("Manufacturer").Value)
        Assert.Equal(upgradeCode, product.Attribute("UpgradeCode").Value)
        ' With MachineWideMsi set, the package must install per machine.
        Assert.Equal("perMachine", product.Element(ns + "Package").Attribute("InstallScope").Value)
        Dim files = wix.Descendants(ns + "File").Select(Function(f) Path.GetFileName(f.Attribute("Source").Value)).OrderBy(Function(n) n).ToList
        Assert.Equal({"Tiny.Core.dll", "Tiny.exe"}, files)
        ' There are three component references for two files, so the feature must hold one
        ' component beyond the files.
        Assert.Equal(3, product.Element(ns + "Feature").Elements(ns + "ComponentRef").Count)
        Assert.Equal("Software\Acme\Tiny", wix.Descendants(ns + "RegistryValue").Single.Attribute("Key").Value)
        Dim exe = wix.Descendants(ns + "File").Single(Function(f) f.Attribute("Source").Value.EndsWith("Tiny.exe"))
        ' The extension is looked up by its Id without the dot. Its verb must open the exe,
        ' matched through the File Id.
        Dim verb = wix.Descendants(ns + "Extension").Single(Function(e) e.Attribute("Id").Value = "tiny").Element(ns + "Verb")
        Assert.Equal(exe.Attribute("Id").Value, verb.Attribute("TargetFile").Value)
        ' Read back as a WiX project, the source is of the release's version.
        Dim wxs As New FileInfo(Path.Combine(dir.FullName, "Tiny.wxs"))
        wix.Save(wxs.FullName)
        Assert.True(New WixProject(wxs).Es(New System.Version(1, 2, 3, 7)))
    End Sub

    ''' <summary>
    ''' GET downloads the JSON of an address and turns it into the XML of the DataSet inferred from it (its Result, which
    ''' the BULK DATASET of its body loads: that one writes with SqlBulkCopy, SQL Server only). The address is a file of
    ''' the local HTTP replacement.
    ''' </summary>
    <Fact>
    Public Sub GetAction_TurnsTheJsonOfTheAddressIntoADataset()
        ' Put publishes the JSON at files/rates.json on the local HTTP server. The Finally stops
        ' the server even when a check fails.
        Dim server As New LocalServices.HttpServer
        server.Start()
        Try
            server.Documents("files").Put("rates.json", "{""rates"":[{""code"":""EUR"",""rate"":""1.0""},{""code"":""USD"",""rate"":""1.1""}]}")
            Dim url = New Uri(server.BaseUri, "files/rates.json").ToString
            Dim download As New GetAction With {
                .RequestUri = CType(GetType(IExpression(Of String)).CreateExpressionOrValue(url), IExpression(Of String)),
                .TransformJsonTo = OutputFormats.Dataset}

            Dim result = download.Get(New EngineContext)

            Dim data As New DataSet
            ' The result is DataSet XML. Read back, the rates array becomes a table named rates
            ' with one row per element, EUR then USD.
            data.ReadXml(New StringReader(result))
            Assert.Equal({"EUR", "USD"}, data.Tables("rates").Rows.Cast(Of DataRow).Select(Function(r) CStr(r("code"))))
            ' The server records each request. The download must have asked for this path with the
            ' User-Agent Sydadex.
            Assert.Contains(server.Requests, Function(r) r.FullPath = "files/rates.json" AndAlso r.Headers("User-Agent") = "Sydadex")
        Finally
            server.Stop()
        End Try
    End Sub

    ''' <summary>
    ''' The Excel export of a dashboard (BellaLin's export button): one workbook per report, one sheet and table per panel with
    ''' the panel's rows on the dashboard's catalog (PostgreSQL).
    ''' </summary>
    <Fact>
    Public Sub CreateExcel_ExportsEachPanelOfTheReportAsATableOfItsWorkbook()
        Dim table = "dz_sales_" & Guid.NewGuid.ToString("N").Substring(0, 8)
        ' Npgsql runs both statements of the one command. Region N (1 and 2) and region S (5) give
        ' the sums the export must show: N 3 and S 5.
        PgScalar($"create table {table} (region varchar(10), amount int); insert into {table} values ('N', 1), ('N', 2), ('S', 5)")
        Try
            Dim pg = Postgres()
            pg.Name = "pg"
            ' The alias s is what the business items' definitions refer to. Amount sums s.amount,
            ' so selecting Region together with it groups by region.
            Dim sales As New CommonTable With {.TableName = table, .TableAlias = "s", .TableColumns = New List(Of ITableColumn) From {
                New CommonTableColumn With {.Name = "region", .DataType = "varchar(10)", .IsNullable = True},
                New CommonTableColumn With {.Name = "amount", .DataType = "int", .IsNullable = True}}}
            Dim catalog As New CommonCatalog With {.Name = "shop", .DataSource = pg, .Dialect = SqlDialect.Postgres, .LocalAuthenticationMode = SydadexAuthenticationMode.None,
                .Tables = New List(Of ITable) From {sales}, .Items = New List(Of IBusinessItem) From {
                    New CommonBusinessItem With {.Name = "Region", .Definition = "s.region".ToExpression},
                    New CommonBusinessItem With {.Name = "Amount", .Definition = "SUM(s.amount)".ToExpression}}}
            catalog.Initialize(New InitializationOptions)
            Dim dashboard As New Dashboard With {.Catalogo = catalog}
            ' The panel's query names business items in brackets and the catalog by its name,
            ' shop. The panel name becomes the sheet name read below.
            Dim panel = dashboard.NewReport("Sales").Sheets.Single.NuevoPanel("SELECT [Region], [Amount] FROM DATABASE [shop]")
            panel.Name = "byRegion"
            Dim export As New CreateExcelAction With {.Document = dashboard, .OutputDirectory = TempDirectory()}

            export.ExecuteDefault()

            Dim file = export.CreatedFiles.Single
            Assert.Equal("Sales.xlsx", file.Name)
            Using wb As New ClosedXML.Excel.XLWorkbook(file.FullName)
                Dim sheet = wb.Worksheet("byRegion")
                ' Rows are sorted before the check because the query does not fix the order of its
                ' groups.
                Dim rows = sheet.Tables.Single.DataRange.Rows.Select(Function(r) $"{r.Cell(1).GetString}|{r.Cell(2).GetString}").OrderBy(Function(s) s)
                Assert.Equal({"N|3", "S|5"}, rows)
            End Using
        Finally
            PgScalar($"drop table if exists {table}")
        End Try
    End Sub

    ''' <summary>
    ''' The last step of a release records it in the deploy database of the company configuration (Deployments: name,
    ''' version, updates folder, start and end).
    ''' </summary>
    <Fact>
    Public Sub ReleaseRecord_IsWrittenInTheDeployDatabase()
        UseMoto()
        Dim dir = TempDirectory()
        Dim project As New FileInfo(Path.Combine(dir.FullName, "Tiny", "Tiny.vbproj"))
        project.Directory.Create()
        File.WriteAllText(project.FullName, "<Project Sdk=""Microsoft.NET.Sdk""><PropertyGroup><AssemblyName>Tiny</AssemblyName><TargetFramework>net10.0</TargetFramework></PropertyGroup></Project>")
        Dim company As New FileInfo(Path.Combine(dir.FullName, "company.sdl"))
        File.WriteAllText(company.FullName, ExtensionesDeObject_Sql.SydadexSerialize(New CompanyDeployConfiguration With {
            .BucketName = "releases", .BuildDirectory = dir.CreateSubdirectory("build"), .DeployDatabase = Postgres()}))
        Dim name = "Tiny" & Guid.NewGuid.ToString("N").Substring(0, 6)
        Dim release As New ReleaseProjectAction With {.ProjectFile = project, .CompanyConfiguration = company, .ReleaseName = name,
            .ReleaseMode = ReleaseMode.Nuget, .IsInitialRelease = True, .Version = New System.Version(1, 2, 3)}
        Dim record = release.SubActions.OfType(Of SquirrelUpdateDeploydatabase).Single
        Dim engine As New EngineContext
        ' Deploy runs on the same database before the record step, so its schema is in place when
        ' the step writes.
        Call New DeployDatabase(release.Config.DeployDatabase).Deploy(engine)

        engine.Execute(record)

        Dim rows = New DeployDatabase(release.Config.DeployDatabase).GetEntities(Of DeploymentsRow).Where(Function(r) r.Name = name).ToList
        Assert.Equal("1.2.3", rows.Single.Version)
        ' TrimEnd lets the check pass with or without a trailing slash on the stored folder.
        Assert.EndsWith($"updates/{name}", rows.Single.AmazonDirectory.TrimEnd("/"c))
    End Sub

    ''' <summary>
    ''' CREATE STATIC WEB crawls a site from its pages (through the site router stand-in, a local folder): each page reached
    ''' is written to the output, resource folders are copied, and the statistics page names the broken links.
    ''' </summary>
    <Fact>
    Public Sub CreateStaticWeb_WritesThePagesItReachesAndReportsBrokenLinks()
        Dim site = TempDirectory()
        ' index.html links page2.html and an image in img. page2.html links back and to
        ' missing.html, which does not exist, so a crawl from index reaches both pages and one
        ' broken link.
        File.WriteAllText(Path.Combine(site.FullName, "index.html"), "<html><body><a href=""page2.html"">2</a><img src=""img/logo.png""/></body></html>")
        File.WriteAllText(Path.Combine(site.FullName, "page2.html"), "<html><body><a href=""index.html"">1</a><a href=""missing.html"">x</a></body></html>")
        Directory.CreateDirectory(Path.Combine(site.FullName, "img"))
        File.WriteAllBytes(Path.Combine(site.FullName, "img", "logo.png"), {1, 2, 3})
        Dim output = TempDirectory()

        Call New EngineContext().Execute(New CreateStaticWebAction With {.Site = site, .OutputDirectory = output})

        Assert.Contains("href=""page2.html""", File.ReadAllText(Path.Combine(output.FullName, "index.html")))
        Assert.True(File.Exists(Path.Combine(output.FullName, "page2.html")))
        ' The literal {1, 2, 3} is an Integer array, so the bytes read are widened to Integer and
        ' compared element by element.
        Assert.Equal({1, 2, 3}, File.ReadAllBytes(Path.Combine(output.FullName, "img", "logo.png")).Select(Function(b) CInt(b)))
        Assert.Contains("missing.html", File.ReadAllText(Path.Combine(output.FullName, "GenerationInfo.html")))
    End Sub

    ''' <summary>
    ''' An SDL name that DralaZa declares beside a lower layer reads into one class: the declaring types stand in one line of
    ''' inheritance (EXCEL DISPLAY: DralaZa's, with the workbook link, inherits ValmeZo's, which the chat content asks for).
    ''' </summary>
    <Fact>
    Public Sub SdlNamesDralaZaShares_ReadIntoOneClass()
        Dim dralaza = GetType(DralaZa.ExcelDisplay).Assembly
        CurrentDomain.InitMemorizers()
        ' The types that declare SDL themselves are grouped by SDL name. A group with more than
        ' one member and a DralaZa type is a clash unless some type b in it is inherited or
        ' implemented by every member, b itself included in the check. EXCEL DISPLAY's pair passes
        ' because DralaZa's class inherits ValmeZo's.
        Dim clashes = CurrentDomain.AllSdlTypes.Where(Function(t) t.HasNotInheritedAttribute(Of SDL)).
                                                GroupBy(Function(t) t.SdlName).
                                                Where(Function(g) g.Count > 1 AndAlso g.Any(Function(t) t.Assembly Is dralaza)).
                                                Where(Function(g) Not g.Any(Function(b) g.All(Function(o) o.InheritsOrImplements(b)))).
                                                Select(Function(g) $"{g.Key}: {String.Join(", ", g.Select(Function(t) t.FullName))}").ToList
        Assert.Empty(clashes)
        ' With both classes loaded, the name resolves to the derived DralaZa class, and an
        ' instance of it is still a ValmeZo.ExcelDisplay.
        Assert.Same(GetType(DralaZa.ExcelDisplay), "EXCEL DISPLAY".DeserializationType)
        Assert.IsAssignableFrom(Of ValmeZo.ExcelDisplay)(Activator.CreateInstance("EXCEL DISPLAY".DeserializationType))
        ' DEPLOY ENVIRONMENT and API SERVICE must still resolve to ValmeZo's types while DralaZa
        ' is loaded.
        Assert.Same(GetType(ValmeZo.DeployEnvironment), "DEPLOY ENVIRONMENT".DeserializationType)
        Assert.Same(GetType(ValmeZo.ApiService), "API SERVICE".DeserializationType)
    End Sub

    ''' <summary>
    ''' The chat's EXCEL DISPLAY shows its table as a download link that carries the workbook itself (a base64 data URL
    ''' named after the display, cut at its first dot) and lists the columns it holds.
    ''' </summary>
    <Fact>
    Public Sub ExcelDisplay_LinksTheWorkbookAsADataUrl()
        Dim dt As New DataTable("sales")
        dt.Columns.Add("Region", GetType(String))
        dt.Columns.Add("Amount", GetType(Integer))
        dt.Rows.Add("N", 3)
        dt.Rows.Add("S", 5)
        ' The name q1.report is cut at its first dot and .xlsx is added, giving the download name
        ' q1.xlsx.
        Dim display As New DralaZa.ExcelDisplay With {.Name = "q1.report", .DataTable = dt}

        Dim content = display.GetContent()

        Dim link = content.Descendants("a").Single()
        Assert.Equal("q1.xlsx", link.Attribute("download").Value)
        Dim href = link.Attribute("href").Value
        Const prefix = "data:application/vnd.openxmlformats-officedocument.spreadsheetml.sheet;base64,"
        Assert.StartsWith(prefix, href)
        ' The href after the data-URL prefix is the workbook in base64. Decoded, the used range of
        ' its first sheet must be the header row followed by one row per DataTable row.
        Using ms As New MemoryStream(Convert.FromBase64String(href.Substring(prefix.Length))),
              wb As New ClosedXML.Excel.XLWorkbook(ms)
            Dim cells = wb.Worksheets.First().RangeUsed().Rows().Select(Function(r) String.Join("|", r.Cells().Select(Function(c) c.GetString()))).ToList
            Assert.Equal({"Region|Amount", "N|3", "S|5"}, cells)
        End Using
        ' The pre block lists the columns one per line, each starting with a dash.
        Assert.Contains("- Amount", content.Descendants("pre").Single().Value)
    End Sub

    ''' <summary>
    ''' BULK XML SET plans one BULK XML per file of its folder, oldest first and numbered with one digit more than the count
    ''' has, and then the merge view over them.
    ''' </summary>
    <Fact>
    Public Sub BulkXmlSet_PlansABulkXmlPerFileAndTheMergeView()
        Dim dir = TempDirectory()
        Dim older = New FileInfo(Path.Combine(dir.FullName, "b.xml"))
        File.WriteAllText(older.FullName, "<r/>")
        ' b.xml is made an hour older, so it comes first. a.xml is in a sub-folder and newer, so
        ' it comes second, and notes.txt is not XML and must be left out.
        older.LastWriteTime = Date.Now.AddHours(-1)
        File.WriteAllText(Path.Combine(dir.CreateSubdirectory("sub").FullName, "a.xml"), "<r/>")
        File.WriteAllText(Path.Combine(dir.FullName, "notes.txt"), "x")

#Disable Warning BC40000 ' BULK XML is obsolete
        ' The warning is turned off only around the uses of the obsolete BULK XML types.
        Dim action As New BulkXmlSetAction With {.Directory = dir, .TargetSchema = "xml"}
        Dim steps = action.SubActions.ToList

        Dim bulks = steps.OfType(Of BulkXmlAction).ToList
#Enable Warning BC40000
        Assert.Equal({"b.xml", "a.xml"}, bulks.Select(Function(b) b.File.Name))
        ' Two files make a count of one digit, so the prefixes get two digits: 01 and 02.
        Assert.Equal({"01", "02"}, bulks.Select(Function(b) b.TablePrefix))
        Assert.All(bulks, Sub(b) Assert.Equal("xml", b.TargetSchema))
        Assert.Equal("CreateMergeViewAction", steps.Last.GetType.Name)
        ' There are three steps: the two BULK XML actions, then the merge view last.
        Assert.Equal(3, steps.Count)
    End Sub

End Class
