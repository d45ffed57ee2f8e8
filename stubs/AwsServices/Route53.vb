' Stand-in (stubs/AwsServices): not the AWS SDK. Route 53 client over the REST-XML protocol (moto serves it); only the members the program calls.
Imports Amazon.Runtime
Imports Amazon.StandIn
Imports Amazon.Route53.Model

Namespace Amazon.Route53

    Public Class AmazonRoute53Config
        Inherits StandInClientConfig
    End Class

    Public Class AmazonRoute53Client
        Inherits StandInServiceClient

        Public Sub New(credentials As AWSCredentials, region As RegionEndpoint)
            Me.New(credentials, New AmazonRoute53Config With {.RegionEndpoint = region})
        End Sub

        Public Sub New(credentials As AWSCredentials, config As AmazonRoute53Config)
            MyBase.New(credentials, config, "route53", "route53.amazonaws.com", "us-east-1")
        End Sub

        Public Async Function ListHostedZonesAsync(request As ListHostedZonesRequest, Optional ct As Threading.CancellationToken = Nothing) As Task(Of ListHostedZonesResponse)
            Dim r = Await RestXmlAsync("2013-04-01/hostedzone", {KV("marker", request.Marker)}, ct)
            Return New ListHostedZonesResponse With {
                .HostedZones = Items(r, "HostedZones").Select(Function(z) New HostedZone With {
                    .Id = Val(z, "Id"), .Name = Val(z, "Name"), .CallerReference = Val(z, "CallerReference"),
                    .ResourceRecordSetCount = ValLong(z, "ResourceRecordSetCount"),
                    .Config = If(Child(z, "Config") Is Nothing, Nothing, New HostedZoneConfig With {
                        .Comment = Val(Child(z, "Config"), "Comment"), .PrivateZone = ValBool(Child(z, "Config"), "PrivateZone")})}).ToList,
                .IsTruncated = ValBool(r, "IsTruncated"), .NextMarker = Val(r, "NextMarker")}
        End Function

        Public Async Function ListResourceRecordSetsAsync(request As ListResourceRecordSetsRequest, Optional ct As Threading.CancellationToken = Nothing) As Task(Of ListResourceRecordSetsResponse)
            ' The zone id comes as "/hostedzone/ID" or as "ID".
            Dim id = request.HostedZoneId.Split("/"c).Last
            Dim r = Await RestXmlAsync($"2013-04-01/hostedzone/{id}/rrset",
                                       {KV("name", request.StartRecordName), KV("type", request.StartRecordType), KV("identifier", request.StartRecordIdentifier)}, ct)
            Return New ListResourceRecordSetsResponse With {
                .ResourceRecordSets = Items(r, "ResourceRecordSets").Select(Function(x) New ResourceRecordSet With {
                    .Name = Val(x, "Name"), .Type = Val(x, "Type"), .SetIdentifier = Val(x, "SetIdentifier"),
                    .TTL = ValLong(x, "TTL"), .Weight = ValLong(x, "Weight"), .Region = Val(x, "Region"),
                    .GeoLocation = Child(x, "GeoLocation")?.Value, .Failover = Val(x, "Failover"),
                    .MultiValueAnswer = ValBool(x, "MultiValueAnswer"), .HealthCheckId = Val(x, "HealthCheckId"),
                    .TrafficPolicyInstanceId = Val(x, "TrafficPolicyInstanceId"),
                    .ResourceRecords = Items(x, "ResourceRecords").Select(Function(v) New ResourceRecord With {.Value = Val(v, "Value")}).ToList,
                    .AliasTarget = If(Child(x, "AliasTarget") Is Nothing, Nothing, New AliasTarget With {
                        .DNSName = Val(Child(x, "AliasTarget"), "DNSName"), .HostedZoneId = Val(Child(x, "AliasTarget"), "HostedZoneId"),
                        .EvaluateTargetHealth = ValBool(Child(x, "AliasTarget"), "EvaluateTargetHealth")})}).ToList,
                .IsTruncated = ValBool(r, "IsTruncated"), .NextRecordName = Val(r, "NextRecordName"),
                .NextRecordType = Val(r, "NextRecordType"), .NextRecordIdentifier = Val(r, "NextRecordIdentifier")}
        End Function

    End Class

End Namespace

Namespace Amazon.Route53.Model

    Public Class HostedZone
        Public Property Id As String
        Public Property Name As String
        Public Property CallerReference As String
        Public Property ResourceRecordSetCount As Long?
        Public Property Config As HostedZoneConfig
    End Class

    Public Class HostedZoneConfig
        Public Property Comment As String
        Public Property PrivateZone As Boolean?
    End Class

    Public Class ResourceRecordSet
        Public Property Name As String
        ''' <summary>
        ''' Type, Failover and Region are plain strings here. The SDK types them as the constant
        ''' classes RRType, ResourceRecordSetFailover and ResourceRecordSetRegion.
        ''' </summary>
        Public Property Type As String
        Public Property SetIdentifier As String
        Public Property TTL As Long?
        Public Property Weight As Long?
        Public Property Region As String
        ''' <summary>
        ''' GeoLocation holds only the element's text, with its children's values run together. In
        ''' the SDK it is a GeoLocation object that keeps ContinentCode, CountryCode and
        ''' SubdivisionCode apart.
        ''' </summary>
        Public Property GeoLocation As String
        Public Property Failover As String
        Public Property MultiValueAnswer As Boolean?
        Public Property HealthCheckId As String
        Public Property TrafficPolicyInstanceId As String
        Public Property ResourceRecords As List(Of ResourceRecord)
        Public Property AliasTarget As AliasTarget
    End Class

    Public Class ResourceRecord
        Public Property Value As String
    End Class

    Public Class AliasTarget
        Public Property DNSName As String
        Public Property HostedZoneId As String
        Public Property EvaluateTargetHealth As Boolean?
    End Class

    Public Class ListHostedZonesRequest
        Public Property Marker As String
    End Class
    Public Class ListHostedZonesResponse
        Public Property HostedZones As List(Of HostedZone)
        Public Property IsTruncated As Boolean?
        Public Property NextMarker As String
    End Class

    Public Class ListResourceRecordSetsRequest
        Public Property HostedZoneId As String
        Public Property StartRecordName As String
        Public Property StartRecordType As String
        Public Property StartRecordIdentifier As String
    End Class
    Public Class ListResourceRecordSetsResponse
        Public Property ResourceRecordSets As List(Of ResourceRecordSet)
        Public Property IsTruncated As Boolean?
        Public Property NextRecordName As String
        Public Property NextRecordType As String
        Public Property NextRecordIdentifier As String
    End Class

End Namespace
