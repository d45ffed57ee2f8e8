' Stand-in (stubs/AwsServices): not the AWS SDK. Route 53 Domains client over the JSON 1.1 protocol (moto serves it); only the members the program calls.
Imports Amazon.Runtime
Imports Amazon.StandIn
Imports Amazon.Route53Domains.Model

Namespace Amazon.Route53Domains

    Public Class AmazonRoute53DomainsConfig
        Inherits StandInClientConfig
    End Class

    Public Class AmazonRoute53DomainsClient
        Inherits StandInServiceClient

        Public Sub New(credentials As AWSCredentials, region As RegionEndpoint)
            Me.New(credentials, New AmazonRoute53DomainsConfig With {.RegionEndpoint = region})
        End Sub

        ''' <summary>
        ''' The region passed in is ignored, and us-east-1 is always used for signing and for the
        ''' default host. The SDK client keeps the configured region.
        ''' </summary>
        Public Sub New(credentials As AWSCredentials, config As AmazonRoute53DomainsConfig)
            ' Domain registration is served from us-east-1 only.
            MyBase.New(credentials, config, "route53domains", "route53domains.us-east-1.amazonaws.com", "us-east-1")
        End Sub

        Public Async Function ListDomainsAsync(request As ListDomainsRequest, Optional ct As Threading.CancellationToken = Nothing) As Task(Of ListDomainsResponse)
            Dim body As New Dictionary(Of String, Object)
            If request.Marker IsNot Nothing Then body("Marker") = request.Marker
            Dim r = Await JsonAsync("Route53Domains_v20140515.ListDomains", body, ct)
            Return New ListDomainsResponse With {
                .Domains = Arr(r, "Domains").Select(Function(d) New DomainSummary With {
                    .DomainName = Str(d, "DomainName"), .AutoRenew = Bool(d, "AutoRenew"),
                    .TransferLock = Bool(d, "TransferLock"), .Expiry = JDate(d, "Expiry")}).ToList,
                .NextPageMarker = Str(r, "NextPageMarker")}
        End Function

    End Class

End Namespace

Namespace Amazon.Route53Domains.Model

    Public Class DomainSummary
        Public Property DomainName As String
        Public Property AutoRenew As Boolean?
        Public Property TransferLock As Boolean?
        Public Property Expiry As Date?
    End Class

    Public Class ListDomainsRequest
        Public Property Marker As String
    End Class
    Public Class ListDomainsResponse
        Public Property Domains As List(Of DomainSummary)
        Public Property NextPageMarker As String
    End Class

End Namespace
