Imports System.IO
Imports Amazon.EC2
Imports Amazon.EC2.Model
Imports DuckDB.NET.Data
Imports LibGit2Sharp
Imports Parquet.Schema
Imports Parquet.Serialization
Imports DralaZa
Imports ValmeZo

Public Class DralaZaTests

    Private Shared Function TempDirectory() As DirectoryInfo
        Return Directory.CreateTempSubdirectory("dralaza-")
    End Function

    <Fact>
    Public Sub ImportParquet_LoadsTheFileIntoADuckDbTable()
        Dim dir = TempDirectory()
        Dim parquetFile = Path.Combine(dir.FullName, "sales.parquet")
        Dim schema As New ParquetSchema(New DataField(Of Integer)("id"), New DataField(Of String)("product"))
        Dim rows As New List(Of IDictionary(Of String, Object)) From {
            New Dictionary(Of String, Object) From {{"id", 1}, {"product", "pen"}},
            New Dictionary(Of String, Object) From {{"id", 2}, {"product", "ink"}}}
        Using fs = File.Create(parquetFile)
            ParquetSerializer.SerializeUntypedAsync(rows, schema, fs).GetAwaiter.GetResult()
        End Using
        Dim db = Path.Combine(dir.FullName, "target.duckdb")
        Dim engine As New EngineContext With {.Connection = New DatasourceDuckDb With {.File = db}}

        engine.Execute(New ImportParquetAction With {.SourceLocation = parquetFile, .TableName = "sales"})

        Using cnn As New DuckDBConnection($"Data Source={db}")
            cnn.Open()
            Using cmd = cnn.CreateCommand
                cmd.CommandText = "SELECT string_agg(product, ',' ORDER BY id) FROM sales"
                Assert.Equal("pen,ink", cmd.ExecuteScalar())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ExcelTarget_WritesTheTablesThatTheWorkbookReadsBack()
        Dim xlsx As New FileInfo(Path.Combine(TempDirectory().FullName, "report.xlsx"))
        Dim dt As New DataTable("Sales")
        dt.Columns.Add("Product", GetType(String))
        dt.Columns.Add("Units", GetType(Double))
        dt.Rows.Add("pen", 3)
        dt.Rows.Add("ink", 5)
        Dim ds As New DataSet
        ds.Tables.Add(dt)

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
        Assert.False(New GitLocalFileLocation("gitlocal://acme.site.main/docs/b.txt").Exists)
    End Sub

    ''' <summary>
    ''' AWS calls go to the account of the AWS settings: the local moto server (CI starts it and sets
    ''' AWS_ENDPOINT_URL; 5000 is moto's own port).
    ''' </summary>
    Private Shared Function UseMoto() As String
        If String.IsNullOrEmpty(Environment.GetEnvironmentVariable("AWS_ENDPOINT_URL")) Then Environment.SetEnvironmentVariable("AWS_ENDPOINT_URL", "http://127.0.0.1:5000")
        Environment.SetEnvironmentVariable("AWS_ACCESS_KEY_ID", "testing")
        Environment.SetEnvironmentVariable("AWS_SECRET_ACCESS_KEY", "testing")
        Environment.SetEnvironmentVariable("AWS_REGION", "us-east-1")
        Return Environment.GetEnvironmentVariable("AWS_ENDPOINT_URL")
    End Function

    <Fact>
    Public Sub AwsViews_ListTheVpcsAndTheirTags()
        Dim endpoint = UseMoto()
        Dim seed As New AmazonEC2Client(New Amazon.Runtime.BasicAWSCredentials("testing", "testing"),
                                        New AmazonEC2Config With {.ServiceURL = endpoint, .AuthenticationRegion = "us-east-1"})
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
        Dim sqs As New Amazon.SQS.AmazonSQSClient(New Amazon.Runtime.BasicAWSCredentials("testing", "testing"),
                                                  New Amazon.SQS.AmazonSQSConfig With {.ServiceURL = endpoint, .AuthenticationRegion = "us-east-1"})
        Dim url = sqs.CreateQueueAsync("jobs-" & Guid.NewGuid.ToString("N")).GetAwaiter.GetResult.QueueUrl
        Dim queue As New AmazonQueueSQS(New Uri(url), New AmazonKey With {.AccessKey = "testing", .SecretKey = "testing"})

        Assert.Equal(Net.HttpStatusCode.OK, queue.EnqueueText("run job 7"))
        Dim message = queue.GetMessage
        Assert.Equal("run job 7", message.Body)
        queue.Delete(message)

        Assert.Null(queue.GetMessage)
    End Sub

End Class
