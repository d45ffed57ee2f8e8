Imports ValmeZo
Imports Sydadex.Sql
Imports Amazon
Imports Amazon.EC2
Imports Amazon.EC2.Model
Imports Amazon.S3
Imports Amazon.S3.Model
Imports Amazon.Runtime
Imports Amazon.CloudFront
Imports Amazon.CloudFront.Model
Imports Amazon.IdentityManagement
Imports Amazon.IdentityManagement.Model
Imports Amazon.CognitoIdentityProvider
Imports Amazon.CognitoIdentityProvider.Model
Imports Amazon.CertificateManager
Imports Amazon.Route53
Imports Amazon.Route53.Model
Imports Amazon.Route53Domains
Imports Amazon.Route53Domains.Model
Imports Amazon.ElasticBeanstalk
Imports Amazon.ElasticBeanstalk.Model
Imports Amazon.Amplify
Imports Amazon.Amplify.Model
Imports ValmeZo.Parquet

''' <summary>
''' CronoView que obtiene todas las zonas alojadas de AWS Route53, proporcionando su Id, Nombre, número de registros de conjuntos de registros y CallerReference.
''' </summary>
''' <remarks>El nombre completo de esta CronoView es "aws.hosted_zones".</remarks>
<Name("Aws$hosted_zones")>
Public Class HostedZonesCronoView
    Inherits AwsCronoView(Of Amazon.Route53.Model.HostedZone)
    Implements CloudCronoView

    ''' <summary>
    ''' Nombre de esta CronoView
    ''' </summary>
    ''' <remarks>Nombre de esta CronoView</remarks>
    Public Const ViewName As String = "aws.hosted_zones"

    ''' <summary>
    ''' Identifier de esta CronoView.
    ''' </summary>
    Public Shared Shadows ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    ''' <summary>
    ''' Envía las consultas necesarias y añade las filas a la CronoView.
    ''' </summary>
    Public Overrides Sub FillRows(context As TranspileContext)
        ' One row per hosted zone. Config may be null, so Comment and PrivateZone become null
        ' instead of failing.
        For Each Zone In Client.Route53Client.ListHostedZones
            AddRow(Zone,
                   KeyValue("Comment", Zone?.Config?.Comment),
                   KeyValue("PrivateZone", Zone?.Config?.PrivateZone))
        Next
    End Sub

    ''' <summary>
    ''' Identificadores de columna.
    ''' </summary>
    Public Overrides ReadOnly Property PropertyNames As IEnumerable(Of String)
        Get
            ' Only these zone properties are columns. Comment and PrivateZone come from the
            ' extra key-values added in FillRows.
            Return {"Id",
                    "Name",
                    "ResourceRecordSetCount",
                    "CallerReference"}
        End Get
    End Property

End Class


''' <summary>
''' CronoView que obtiene todos los conjuntos de registros de todas las zonas alojadas de AWS Route53.
''' </summary>
''' <remarks>El nombre completo de esta CronoView es "aws.hosted_zone_recordsets".</remarks>
<Name("Aws$hosted_zone_recordsets")>
Public Class HostedZoneRecordSetsCronoView
    Inherits AwsCronoView(Of Amazon.Route53.Model.ResourceRecordSet)
    Implements CloudCronoView

    ''' <summary>
    ''' Nombre de esta CronoView
    ''' </summary>
    ''' <remarks>Nombre de esta CronoView</remarks>
    Public Const ViewName As String = "aws.hosted_zone_recordsets"

    ''' <summary>
    ''' Identifier de esta CronoView.
    ''' </summary>
    Public Shared Shadows ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    ''' <summary>
    ''' Envía las consultas necesarias y añade las filas a la CronoView.
    ''' </summary>
    Public Overrides Sub FillRows(context As TranspileContext)
        ' Record sets are listed one zone at a time, so there is one request per hosted zone
        ' after the zone listing.
        Dim route53 = Client.Route53Client
        For Each Zone In route53.ListHostedZones
            For Each Rec In route53.ListResourceRecordSets(Zone)
                ' For alias records the target DNS name is kept as its own column and also
                ' used as the fallback for Value1.
                Dim dnsNameTarget = KeyValue("DNSName", Rec.AliasTarget?.DNSName)
                ' Null values are dropped before positions are taken, so Value1 to Value6 are
                ' the first six non-null record values. Any values past the sixth appear in no
                ' column.
                Dim values = Rec.ResourceRecords?.Select(Function(r) r.Value).EmptyIfNull.SkipNulls.ToList
                ' Value joins the non-null entries with ";". For example, a record with values
                ' "a" and "b" and no alias target gives Value "a;b", Value1 "a", Value2 "b",
                ' and Value3 to Value6 null.
                AddRow(Rec,
                       KeyValue("HostedZone", Zone.Name),
                       KeyValue("Type", Rec.Type),
                       KeyValue("Value", {KeyValue("Value1", values.FirstOrDefault.IfIsNull(Function() CStr(dnsNameTarget.Value))),
                                          KeyValue("Value2", values.Skip(1).FirstOrDefault),
                                          KeyValue("Value3", values.Skip(2).FirstOrDefault),
                                          KeyValue("Value4", values.Skip(3).FirstOrDefault),
                                          KeyValue("Value5", values.Skip(4).FirstOrDefault),
                                          KeyValue("Value6", values.Skip(5).FirstOrDefault),
                                          dnsNameTarget}.Select(Of String)(Function(t) t.Value).SkipNulls.Join(";")),
                       KeyValue("Value1", values.FirstOrDefault.IfIsNull(Function() CStr(dnsNameTarget.Value))),
                       KeyValue("Value2", values.Skip(1).FirstOrDefault),
                       KeyValue("Value3", values.Skip(2).FirstOrDefault),
                       KeyValue("Value4", values.Skip(3).FirstOrDefault),
                       KeyValue("Value5", values.Skip(4).FirstOrDefault),
                       KeyValue("Value6", values.Skip(5).FirstOrDefault),
                       dnsNameTarget,
                       KeyValue("HostedZoneId", Rec.AliasTarget?.HostedZoneId))
            Next
        Next
    End Sub

    ''' <summary>
    ''' Identificadores de columna.
    ''' </summary>
    Public Overrides ReadOnly Property PropertyNames As IEnumerable(Of String)
        Get
            ' Routing properties such as Weight, Region, GeoLocation and Failover are listed
            ' here. Type and the values are added as extra key-values in FillRows.
            Return {"Name",
                    "SetIdentifier",
                    "TTL",
                    "Weight",
                    "Region",
                    "GeoLocation",
                    "Failover",
                    "MultiValueAnswer",
                    "HealthCheckId",
                    "TrafficPolicyInstanceId"}
        End Get
    End Property

End Class
