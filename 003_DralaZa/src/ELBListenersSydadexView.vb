' Lists load balancer listeners as a view, one row per listener returned by AllListeners, with a
' certificate ARN added as an extra column.
Imports Amazon.ElasticLoadBalancingV2.Model
Imports Sydadex.Sql

<Name("Aws$listeners")>
Public Class ELBListenersSydadexView : Inherits AwsSydadexView(Of Listener) : Implements CloudSydadexView
    Public Const ViewName As String = "aws.listeners"
    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    Public Overrides Sub FillRows(context As TranspileContext)
        For Each listener In client.ELB.AllListeners
            ' Only the first certificate's ARN is kept. A listener whose certificate list is
            ' absent or empty gets Nothing here.
            Dim certKey = KeyValue("CertificateArn", listener.Certificates?.FirstOrDefault?.CertificateArn)
            AddRow(listener, {certKey})
        Next
    End Sub
    Overrides ReadOnly Property PropertyNames As IEnumerable(Of String)
        Get
            Return {NameOf(Listener.ListenerArn),
NameOf(Listener.LoadBalancerArn),
NameOf(Listener.Port),
NameOf(Listener.Protocol),
NameOf(Listener.SslPolicy)}
        End Get
    End Property
End Class
