' Stand-in (stubs/AwsServices): not the AWS SDK. CloudFront client over the REST-XML protocol (moto serves it); only the members the program calls.
Imports Amazon.Runtime
Imports Amazon.StandIn
Imports Amazon.CloudFront.Model

Namespace Amazon.CloudFront

    Public Class AmazonCloudFrontConfig
        Inherits StandInClientConfig
    End Class

    Public Class AmazonCloudFrontClient
        Inherits StandInServiceClient

        Public Sub New(credentials As AWSCredentials, region As RegionEndpoint)
            Me.New(credentials, New AmazonCloudFrontConfig With {.RegionEndpoint = region})
        End Sub

        Public Sub New(credentials As AWSCredentials, config As AmazonCloudFrontConfig)
            MyBase.New(credentials, config, "cloudfront", "cloudfront.amazonaws.com", "us-east-1")
        End Sub

        Public Async Function ListDistributionsAsync(request As ListDistributionsRequest, Optional ct As Threading.CancellationToken = Nothing) As Task(Of ListDistributionsResponse)
            Dim r = Await RestXmlAsync("2020-05-31/distribution", {KV("Marker", request.Marker)}, ct)
            Return New ListDistributionsResponse With {
                .DistributionList = New DistributionList With {
                    .Items = Items(r, "Items").Select(Function(d) New DistributionSummary With {
                        .Id = Val(d, "Id"), .ARN = Val(d, "ARN"), .Comment = Val(d, "Comment"),
                        .DomainName = Val(d, "DomainName"), .Status = Val(d, "Status"),
                        .Enabled = ValBool(d, "Enabled"), .LastModifiedTime = ValDate(d, "LastModifiedTime")}).ToList,
                    .IsTruncated = ValBool(r, "IsTruncated"), .NextMarker = Val(r, "NextMarker")}}
        End Function

    End Class

End Namespace

Namespace Amazon.CloudFront.Model

    ''' <summary>
    ''' Far fewer fields than the SDK summary: origins, aliases and cache behaviors are not read.
    ''' </summary>
    Public Class DistributionSummary
        Public Property Id As String
        Public Property ARN As String
        Public Property Comment As String
        Public Property DomainName As String
        Public Property Status As String
        Public Property Enabled As Boolean?
        Public Property LastModifiedTime As Date?
    End Class

    Public Class DistributionList
        Public Property Items As List(Of DistributionSummary)
        Public Property IsTruncated As Boolean?
        Public Property NextMarker As String
    End Class

    ''' <summary>
    ''' Only Marker is sent; the SDK request also has MaxItems, which this stub lacks.
    ''' </summary>
    Public Class ListDistributionsRequest
        Public Property Marker As String
    End Class
    Public Class ListDistributionsResponse
        Public Property DistributionList As DistributionList
    End Class

End Namespace
