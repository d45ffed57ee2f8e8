' Stand-in (stubs/AwsServices): not the AWS SDK. Amplify client over the REST-JSON protocol (moto has no Amplify: the calls need a real endpoint); only the members the program calls.
Imports Amazon.Runtime
Imports Amazon.StandIn
Imports Amazon.Amplify.Model

Namespace Amazon.Amplify

    Public Class AmazonAmplifyConfig
        Inherits StandInClientConfig
    End Class

    Public Class AmazonAmplifyClient
        Inherits StandInServiceClient

        Public Sub New(credentials As AWSCredentials, region As RegionEndpoint)
            Me.New(credentials, New AmazonAmplifyConfig With {.RegionEndpoint = region})
        End Sub

        Public Sub New(credentials As AWSCredentials, config As AmazonAmplifyConfig)
            MyBase.New(credentials, config, "amplify", "amplify")
        End Sub

        Public Async Function ListAppsAsync(request As ListAppsRequest, Optional ct As Threading.CancellationToken = Nothing) As Task(Of ListAppsResponse)
            Dim r = Await RestJsonAsync("apps", {KV("nextToken", request.NextToken)}, ct)
            Return New ListAppsResponse With {
                .Apps = Arr(r, "apps").Select(Function(a) New App With {
                    .AppId = Str(a, "appId"), .AppArn = Str(a, "appArn"), .Name = Str(a, "name"),
                    .DefaultDomain = Str(a, "defaultDomain")}).ToList,
                .NextToken = Str(r, "nextToken")}
        End Function

        Public Async Function ListDomainAssociationsAsync(request As ListDomainAssociationsRequest, Optional ct As Threading.CancellationToken = Nothing) As Task(Of ListDomainAssociationsResponse)
            Dim r = Await RestJsonAsync($"apps/{Uri.EscapeDataString(request.AppId)}/domains", {KV("nextToken", request.NextToken)}, ct)
            Return New ListDomainAssociationsResponse With {
                .DomainAssociations = Arr(r, "domainAssociations").Select(Function(d) New DomainAssociation With {
                    .DomainName = Str(d, "domainName"), .DomainStatus = Str(d, "domainStatus"),
                    .CertificateVerificationDNSRecord = Str(d, "certificateVerificationDNSRecord"),
                    .DomainAssociationArn = Str(d, "domainAssociationArn"), .EnableAutoSubDomain = Bool(d, "enableAutoSubDomain"),
                    .StatusReason = Str(d, "statusReason"), .UpdateStatus = Str(d, "updateStatus")}).ToList,
                .NextToken = Str(r, "nextToken")}
        End Function

    End Class

End Namespace

Namespace Amazon.Amplify.Model

    ''' <summary>
    ''' Keeps only four of the SDK App's fields; others the service returns, such as repository,
    ''' platform and creation time, are dropped here.
    ''' </summary>
    Public Class App
        Public Property AppId As String
        Public Property AppArn As String
        Public Property Name As String
        Public Property DefaultDomain As String
    End Class

    ''' <summary>
    ''' No SubDomains list here, unlike the SDK class.
    ''' </summary>
    Public Class DomainAssociation
        Public Property DomainName As String
        Public Property DomainStatus As String
        Public Property CertificateVerificationDNSRecord As String
        Public Property DomainAssociationArn As String
        Public Property EnableAutoSubDomain As Boolean?
        Public Property StatusReason As String
        Public Property UpdateStatus As String
    End Class

    ''' <summary>
    ''' Only the token is sent; the SDK request also takes MaxResults, which this stub lacks, so the
    ''' page size is the service default.
    ''' </summary>
    Public Class ListAppsRequest
        Public Property NextToken As String
    End Class
    Public Class ListAppsResponse
        Public Property Apps As List(Of App)
        Public Property NextToken As String
    End Class

    Public Class ListDomainAssociationsRequest
        Public Property AppId As String
        Public Property NextToken As String
    End Class
    Public Class ListDomainAssociationsResponse
        Public Property DomainAssociations As List(Of DomainAssociation)
        Public Property NextToken As String
    End Class

End Namespace
