' Stand-in (stubs/AwsServices): not the AWS SDK. Elastic Load Balancing v2 client over the query protocol (moto serves it); only the members the program calls.
Imports Amazon.Runtime
Imports Amazon.StandIn
Imports Amazon.ElasticLoadBalancingV2.Model

Namespace Amazon.ElasticLoadBalancingV2

    Public Class AmazonElasticLoadBalancingV2Config
        Inherits StandInClientConfig
    End Class

    Public Class AmazonElasticLoadBalancingV2Client
        Inherits StandInServiceClient

        Private Const Version As String = "2015-12-01"

        Public Sub New(credentials As AWSCredentials, region As RegionEndpoint)
            Me.New(credentials, New AmazonElasticLoadBalancingV2Config With {.RegionEndpoint = region})
        End Sub

        Public Sub New(credentials As AWSCredentials, config As AmazonElasticLoadBalancingV2Config)
            MyBase.New(credentials, config, "elasticloadbalancing", "elasticloadbalancing")
        End Sub

        Public Async Function DescribeLoadBalancersAsync(request As DescribeLoadBalancersRequest, Optional ct As Threading.CancellationToken = Nothing) As Task(Of DescribeLoadBalancersResponse)
            Dim r = Await QueryAsync("DescribeLoadBalancers", Version, {KV("Marker", request.Marker)}, ct)
            Return New DescribeLoadBalancersResponse With {
                .LoadBalancers = Items(r, "LoadBalancers").Select(Function(l) New LoadBalancer With {
                    .LoadBalancerArn = Val(l, "LoadBalancerArn"), .LoadBalancerName = Val(l, "LoadBalancerName"),
                    .Scheme = Val(l, "Scheme"), .Type = Val(l, "Type"), .VpcId = Val(l, "VpcId"),
                    .CanonicalHostedZoneId = Val(l, "CanonicalHostedZoneId"), .CreatedTime = ValDate(l, "CreatedTime"),
                    .CustomerOwnedIpv4Pool = Val(l, "CustomerOwnedIpv4Pool"), .DNSName = Val(l, "DNSName"),
                    .IpAddressType = Val(l, "IpAddressType"),
                    .State = If(Child(l, "State") Is Nothing, Nothing, New LoadBalancerState With {
                        .Code = If(Val(Child(l, "State"), "Code") Is Nothing, Nothing, New LoadBalancerStateEnum(Val(Child(l, "State"), "Code"))),
                        .Reason = Val(Child(l, "State"), "Reason")})}).ToList,
                .NextMarker = Val(r, "NextMarker")}
        End Function

        Public Async Function DescribeListenersAsync(request As DescribeListenersRequest, Optional ct As Threading.CancellationToken = Nothing) As Task(Of DescribeListenersResponse)
            Dim r = Await QueryAsync("DescribeListeners", Version, {KV("LoadBalancerArn", request.LoadBalancerArn), KV("Marker", request.Marker)}, ct)
            Return New DescribeListenersResponse With {
                .Listeners = Items(r, "Listeners").Select(Function(l) New Listener With {
                    .ListenerArn = Val(l, "ListenerArn"), .LoadBalancerArn = Val(l, "LoadBalancerArn"),
                    .Port = CType(ValLong(l, "Port"), Integer?), .Protocol = Val(l, "Protocol"), .SslPolicy = Val(l, "SslPolicy"),
                    .Certificates = Items(l, "Certificates").Select(Function(c) New Certificate With {
                        .CertificateArn = Val(c, "CertificateArn"), .IsDefault = ValBool(c, "IsDefault")}).ToList}).ToList,
                .NextMarker = Val(r, "NextMarker")}
        End Function

    End Class

End Namespace

Namespace Amazon.ElasticLoadBalancingV2.Model

    ''' <summary>
    ''' Lacks the SDK's AvailabilityZones and SecurityGroups lists.
    ''' </summary>
    Public Class LoadBalancer
        Public Property LoadBalancerArn As String
        Public Property LoadBalancerName As String
        Public Property Scheme As String
        Public Property Type As String
        Public Property VpcId As String
        Public Property CanonicalHostedZoneId As String
        Public Property CreatedTime As Date?
        Public Property CustomerOwnedIpv4Pool As String
        Public Property DNSName As String
        Public Property IpAddressType As String
        Public Property State As LoadBalancerState
    End Class

    Public Class LoadBalancerState
        Public Property Code As LoadBalancerStateEnum
        Public Property Reason As String
    End Class

    ''' <summary>
    ''' Holds only the string from the response; the SDK class also offers constants such as Active
    ''' and Provisioning and FindValue, which this stub lacks.
    ''' </summary>
    Public Class LoadBalancerStateEnum
        Inherits ConstantClass
        Public Sub New(value As String)
            MyBase.New(value)
        End Sub
    End Class

    ''' <summary>
    ''' No DefaultActions list, unlike the SDK class.
    ''' </summary>
    Public Class Listener
        Public Property ListenerArn As String
        Public Property LoadBalancerArn As String
        Public Property Port As Integer?
        Public Property Protocol As String
        Public Property SslPolicy As String
        Public Property Certificates As List(Of Certificate)
    End Class

    Public Class Certificate
        Public Property CertificateArn As String
        Public Property IsDefault As Boolean?
    End Class

    ''' <summary>
    ''' Only Marker is sent; the SDK request can also pass Names, LoadBalancerArns and PageSize,
    ''' which this stub lacks.
    ''' </summary>
    Public Class DescribeLoadBalancersRequest
        Public Property Marker As String
    End Class
    Public Class DescribeLoadBalancersResponse
        Public Property LoadBalancers As List(Of LoadBalancer)
        Public Property NextMarker As String
    End Class

    ''' <summary>
    ''' The SDK request also takes ListenerArns and PageSize, absent here.
    ''' </summary>
    Public Class DescribeListenersRequest
        Public Property LoadBalancerArn As String
        Public Property Marker As String
    End Class
    Public Class DescribeListenersResponse
        Public Property Listeners As List(Of Listener)
        Public Property NextMarker As String
    End Class

End Namespace
