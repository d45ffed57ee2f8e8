' Builds one row per Elastic Beanstalk environment from that environment's resource description,
' fetched separately for each environment. The instance, load balancer, auto scaling group and
' launch configuration lists each contribute a single identifier as an extra column.
' EnvironmentName is the only fixed property column.
Imports Amazon.ElasticBeanstalk
Imports Amazon.ElasticBeanstalk.Model
Imports Sydadex.Sql

<Name("Aws$elastic_beanstalk_environment_resources")>
Public Class ElasticBeanstalkEnvironmentResourcesSydadexView : Inherits AwsSydadexView(Of EnvironmentResourceDescription) : Implements CloudSydadexView
    Public Const ViewName As String = "aws.elastic_beanstalk_environment_resources"
    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    Public Overrides Sub FillRows(context As TranspileContext)
        Dim cli As ElasticBeanstalkClient = client.ElasticBeanstalk
        For Each env In cli.ListApplicationEnvironments
            ' One EnvironmentResources request is made per environment, so the number of calls
            ' grows with the number of environments.
            Dim resource = cli.EnvironmentResources(env)
            ' Only the first element of each list is used, and the "InstanceName" column holds the
            ' instance Id. A list that is absent or empty gives Nothing.
            Dim instanceNameKey = KeyValue("InstanceName", resource.Instances?.FirstOrDefault?.Id)
            Dim loadBalancerNameKey = KeyValue("LoadBalancerName", resource.LoadBalancers?.FirstOrDefault?.Name)
            Dim autoScalingGroupNameKey = KeyValue("AutoScalingGroupName", resource.AutoScalingGroups?.FirstOrDefault?.Name)
            Dim launchConfigurationNameKey = KeyValue("LaunchConfigurationName", resource.LaunchConfigurations?.FirstOrDefault?.Name)
            AddRow(resource, {instanceNameKey, loadBalancerNameKey, autoScalingGroupNameKey, launchConfigurationNameKey})
        Next
    End Sub

    Overrides ReadOnly Property PropertyNames As IEnumerable(Of String)
        Get
            Return {NameOf(EnvironmentResourceDescription.EnvironmentName)}
        End Get
    End Property
End Class
