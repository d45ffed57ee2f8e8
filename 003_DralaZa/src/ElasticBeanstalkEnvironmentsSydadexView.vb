' Lists the environments returned by ListApplicationEnvironments as a view, one row per
' environment with no extra columns. PropertyNames picks the identifying, status, health,
' endpoint, date and platform fields.
Imports Amazon.ElasticBeanstalk
Imports Amazon.ElasticBeanstalk.Model
Imports Sydadex.Sql

<Name("Aws$elastic_beanstalk_environments")>
Public Class ElasticBeanstalkEnvironmentsSydadexView : Inherits AwsSydadexView(Of EnvironmentDescription) : Implements CloudSydadexView
    Public Const ViewName As String = "aws.elastic_beanstalk_environments"
    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    Public Overrides Sub FillRows(context As TranspileContext)
        Dim cli As ElasticBeanstalkClient = client.ElasticBeanstalk
        AddRows(cli.ListApplicationEnvironments)
    End Sub

    Overrides ReadOnly Property PropertyNames As IEnumerable(Of String)
        Get
            ' PlatformArn is kept as a column here. The platforms view reads the same ARN from the
            ' same ListApplicationEnvironments call to decide which platforms to describe.
            Return {NameOf(EnvironmentDescription.ApplicationName),
NameOf(EnvironmentDescription.EnvironmentName),
NameOf(EnvironmentDescription.EnvironmentId),
NameOf(EnvironmentDescription.EnvironmentArn),
NameOf(EnvironmentDescription.Description),
NameOf(EnvironmentDescription.EndpointURL),
NameOf(EnvironmentDescription.CNAME),
NameOf(EnvironmentDescription.Status),
NameOf(EnvironmentDescription.HealthStatus),
NameOf(EnvironmentDescription.DateCreated),
NameOf(EnvironmentDescription.DateUpdated),
NameOf(EnvironmentDescription.PlatformArn)}
        End Get
    End Property
End Class
