' Lists load balancers as a view, one row per load balancer. The state code is added as an extra
' column next to fixed properties such as ARN, scheme, type and DNS name.
Imports Amazon.ElasticLoadBalancingV2.Model
Imports Sydadex.Sql

<Name("Aws$load_balancers")>
Public Class ELBLoadBalancersSydadexView : Inherits AwsSydadexView(Of LoadBalancer) : Implements CloudSydadexView
    Public Const ViewName As String = "aws.load_balancers"
    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    Public Overrides Sub FillRows(context As TranspileContext)
        For Each load As LoadBalancer In client.ELB.LoadBalancers
            ' The column is keyed "StateName", but its value comes from State.Code. A missing
            ' State or Code leaves it Nothing.
            Dim stateCodeKey = KeyValue("StateName", load.State?.Code?.Value)
            AddRow(load, {stateCodeKey})
        Next
    End Sub

    Overrides ReadOnly Property PropertyNames As IEnumerable(Of String)
        Get
            Return {NameOf(LoadBalancer.LoadBalancerArn),
NameOf(LoadBalancer.LoadBalancerName),
NameOf(LoadBalancer.Scheme),
NameOf(LoadBalancer.Type),
NameOf(LoadBalancer.VpcId),
NameOf(LoadBalancer.CanonicalHostedZoneId),
NameOf(LoadBalancer.CreatedTime),
NameOf(LoadBalancer.CustomerOwnedIpv4Pool),
NameOf(LoadBalancer.DNSName),
NameOf(LoadBalancer.IpAddressType)}
        End Get
    End Property
End Class
