' Lists only the Elastic Beanstalk platforms that current environments use. Platform ARNs are
' collected from ListApplicationEnvironments and reduced with Distinct and SkipNulls. Each
' remaining ARN is described with its own DescribePlatform call before the results go to AddRows.
Imports Amazon.ElasticBeanstalk
Imports Amazon.ElasticBeanstalk.Model
Imports Sydadex.Sql

<Name("Aws$elastic_beanstalk_platforms")>
Public Class ElasticBeanstalkPlatformsSydadexView : Inherits AwsSydadexView(Of PlatformDescription) : Implements CloudSydadexView
    Public Const ViewName As String = "aws.elastic_beanstalk_platforms"
    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    Public Overrides Sub FillRows(context As TranspileContext)
        Dim cli As ElasticBeanstalkClient = client.ElasticBeanstalk
        Dim envs = cli.ListApplicationEnvironments
        ' For environments on ARNs A, A and B, Distinct leaves A and B, so DescribePlatform runs
        ' twice rather than three times. With no environments, no calls are made and no rows are
        ' added.
        Dim arns = envs.Select(Function(env) env.PlatformArn).Distinct.SkipNulls.ToList
        ' ToList runs every DescribePlatform call here, before any row is added.
        Dim platforms = arns.Select(Function(p) cli.DescribePlatform(p)).ToList
        AddRows(platforms)
    End Sub

    Overrides ReadOnly Property PropertyNames As IEnumerable(Of String)
        Get
            Return {NameOf(PlatformDescription.PlatformArn),
NameOf(PlatformDescription.PlatformName),
NameOf(PlatformDescription.PlatformCategory),
NameOf(PlatformDescription.PlatformLifecycleState),
NameOf(PlatformDescription.PlatformStatus),
NameOf(PlatformDescription.SolutionStackName),
NameOf(PlatformDescription.Description),
NameOf(PlatformDescription.Maintainer),
NameOf(PlatformDescription.OperatingSystemName),
NameOf(PlatformDescription.OperatingSystemVersion),
NameOf(PlatformDescription.PlatformBranchLifecycleState),
NameOf(PlatformDescription.PlatformBranchName),
NameOf(PlatformDescription.PlatformOwner),
NameOf(PlatformDescription.PlatformVersion),
NameOf(PlatformDescription.DateCreated),
NameOf(PlatformDescription.DateUpdated)}
        End Get
    End Property
End Class
