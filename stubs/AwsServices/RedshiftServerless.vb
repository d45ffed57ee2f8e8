' Stand-in (stubs/AwsServices): not the AWS SDK. Redshift Serverless client over the JSON 1.1 protocol (moto has no Redshift Serverless: the call needs a real endpoint); only the members the program calls.
Imports Amazon.Runtime
Imports Amazon.StandIn
Imports Amazon.RedshiftServerless.Model

Namespace Amazon.RedshiftServerless

    Public Class AmazonRedshiftServerlessConfig
        Inherits StandInClientConfig
    End Class

    Public Class AmazonRedshiftServerlessClient
        Inherits StandInServiceClient

        Public Sub New(credentials As AWSCredentials, region As RegionEndpoint)
            Me.New(credentials, New AmazonRedshiftServerlessConfig With {.RegionEndpoint = region})
        End Sub

        Public Sub New(credentials As AWSCredentials, config As AmazonRedshiftServerlessConfig)
            MyBase.New(credentials, config, "redshift-serverless", "redshift-serverless")
        End Sub

        Public Async Function GetCredentialsAsync(request As GetCredentialsRequest, Optional ct As Threading.CancellationToken = Nothing) As Task(Of GetCredentialsResponse)
            Dim body As New Dictionary(Of String, Object)
            If request.WorkgroupName IsNot Nothing Then body("workgroupName") = request.WorkgroupName
            If request.DbName IsNot Nothing Then body("dbName") = request.DbName
            If request.DurationSeconds.HasValue Then body("durationSeconds") = request.DurationSeconds.Value
            Dim r = Await JsonAsync("RedshiftServerless.GetCredentials", body, ct)
            Return New GetCredentialsResponse With {
                .DbUser = Str(r, "dbUser"), .DbPassword = Str(r, "dbPassword"), .Expiration = JDate(r, "expiration")}
        End Function

    End Class

End Namespace

Namespace Amazon.RedshiftServerless.Model

    ''' <summary>
    ''' Only the workgroup, database and duration are sent; the AWS SDK's request also accepts a
    ''' custom domain name.
    ''' </summary>
    Public Class GetCredentialsRequest
        Public Property WorkgroupName As String
        Public Property DbName As String
        Public Property DurationSeconds As Integer?
    End Class

    Public Class GetCredentialsResponse
        Public Property DbUser As String
        Public Property DbPassword As String
        Public Property Expiration As Date?
    End Class

End Namespace
