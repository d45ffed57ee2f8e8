' Stand-in (stubs/AwsServices): not the AWS SDK. Elastic Beanstalk client over the query protocol (moto serves applications and environments); only the members the program calls.
Imports Amazon.Runtime
Imports Amazon.StandIn
Imports Amazon.ElasticBeanstalk.Model

Namespace Amazon.ElasticBeanstalk

    Public Class AmazonElasticBeanstalkConfig
        Inherits StandInClientConfig
    End Class

    Public Class AmazonElasticBeanstalkClient
        Inherits StandInServiceClient

        Private Const Version As String = "2010-12-01"

        Public Sub New(credentials As AWSCredentials, region As RegionEndpoint)
            Me.New(credentials, New AmazonElasticBeanstalkConfig With {.RegionEndpoint = region})
        End Sub

        Public Sub New(credentials As AWSCredentials, config As AmazonElasticBeanstalkConfig)
            MyBase.New(credentials, config, "elasticbeanstalk", "elasticbeanstalk")
        End Sub

        ''' <summary>
        ''' The request is never read and no filter is sent, so every application is listed; the
        ''' SDK's request can name applications to restrict this.
        ''' </summary>
        Public Async Function DescribeApplicationsAsync(request As DescribeApplicationsRequest, Optional ct As Threading.CancellationToken = Nothing) As Task(Of DescribeApplicationsResponse)
            Dim r = Await QueryAsync("DescribeApplications", Version, {}, ct)
            Return New DescribeApplicationsResponse With {
                .Applications = Items(r, "Applications").Select(Function(a) New ApplicationDescription With {
                    .ApplicationName = Val(a, "ApplicationName"), .Description = Val(a, "Description"),
                    .ApplicationArn = Val(a, "ApplicationArn"), .DateCreated = ValDate(a, "DateCreated"),
                    .DateUpdated = ValDate(a, "DateUpdated")}).ToList}
        End Function

        Public Async Function DescribeEnvironmentsAsync(request As DescribeEnvironmentsRequest, Optional ct As Threading.CancellationToken = Nothing) As Task(Of DescribeEnvironmentsResponse)
            Dim r = Await QueryAsync("DescribeEnvironments", Version, {KV("ApplicationName", request.ApplicationName), KV("NextToken", request.NextToken)}, ct)
            Return New DescribeEnvironmentsResponse With {
                .Environments = Items(r, "Environments").Select(Function(e) New EnvironmentDescription With {
                    .ApplicationName = Val(e, "ApplicationName"), .EnvironmentName = Val(e, "EnvironmentName"),
                    .EnvironmentId = Val(e, "EnvironmentId"), .EnvironmentArn = Val(e, "EnvironmentArn"),
                    .Description = Val(e, "Description"), .EndpointURL = Val(e, "EndpointURL"), .CNAME = Val(e, "CNAME"),
                    .Status = Val(e, "Status"), .HealthStatus = Val(e, "HealthStatus"),
                    .DateCreated = ValDate(e, "DateCreated"), .DateUpdated = ValDate(e, "DateUpdated"),
                    .PlatformArn = Val(e, "PlatformArn"), .SolutionStackName = Val(e, "SolutionStackName")}).ToList,
                .NextToken = Val(r, "NextToken")}
        End Function

        Public Async Function DescribeEnvironmentResourcesAsync(request As DescribeEnvironmentResourcesRequest, Optional ct As Threading.CancellationToken = Nothing) As Task(Of DescribeEnvironmentResourcesResponse)
            Dim r = Await QueryAsync("DescribeEnvironmentResources", Version, {KV("EnvironmentId", request.EnvironmentId), KV("EnvironmentName", request.EnvironmentName)}, ct)
            Dim x = Child(r, "EnvironmentResources")
            Return New DescribeEnvironmentResourcesResponse With {
                .EnvironmentResources = New EnvironmentResourceDescription With {
                    .EnvironmentName = Val(x, "EnvironmentName"),
                    .Instances = Items(x, "Instances").Select(Function(i) New Instance With {.Id = Val(i, "Id")}).ToList,
                    .LoadBalancers = Items(x, "LoadBalancers").Select(Function(i) New LoadBalancer With {.Name = Val(i, "Name")}).ToList,
                    .AutoScalingGroups = Items(x, "AutoScalingGroups").Select(Function(i) New AutoScalingGroup With {.Name = Val(i, "Name")}).ToList,
                    .LaunchConfigurations = Items(x, "LaunchConfigurations").Select(Function(i) New LaunchConfiguration With {.Name = Val(i, "Name")}).ToList}}
        End Function

        Public Async Function DescribePlatformVersionAsync(request As DescribePlatformVersionRequest, Optional ct As Threading.CancellationToken = Nothing) As Task(Of DescribePlatformVersionResponse)
            Dim r = Await QueryAsync("DescribePlatformVersion", Version, {KV("PlatformArn", request.PlatformArn)}, ct)
            Dim p = Child(r, "PlatformDescription")
            Return New DescribePlatformVersionResponse With {
                .PlatformDescription = New PlatformDescription With {
                    .PlatformArn = Val(p, "PlatformArn"), .PlatformName = Val(p, "PlatformName"),
                    .PlatformCategory = Val(p, "PlatformCategory"), .PlatformLifecycleState = Val(p, "PlatformLifecycleState"),
                    .PlatformStatus = Val(p, "PlatformStatus"), .SolutionStackName = Val(p, "SolutionStackName"),
                    .Description = Val(p, "Description"), .Maintainer = Val(p, "Maintainer"),
                    .OperatingSystemName = Val(p, "OperatingSystemName"), .OperatingSystemVersion = Val(p, "OperatingSystemVersion"),
                    .PlatformBranchLifecycleState = Val(p, "PlatformBranchLifecycleState"), .PlatformBranchName = Val(p, "PlatformBranchName"),
                    .PlatformOwner = Val(p, "PlatformOwner"), .PlatformVersion = Val(p, "PlatformVersion"),
                    .DateCreated = ValDate(p, "DateCreated"), .DateUpdated = ValDate(p, "DateUpdated")}}
        End Function

    End Class

End Namespace

Namespace Amazon.ElasticBeanstalk.Model

    Public Class ApplicationDescription
        Public Property ApplicationName As String
        Public Property Description As String
        Public Property ApplicationArn As String
        Public Property DateCreated As Date?
        Public Property DateUpdated As Date?
    End Class

    ''' <summary>
    ''' Lacks several SDK fields, among them VersionLabel, Health, Tier and TemplateName.
    ''' </summary>
    Public Class EnvironmentDescription
        Public Property ApplicationName As String
        Public Property EnvironmentName As String
        Public Property EnvironmentId As String
        Public Property EnvironmentArn As String
        Public Property Description As String
        Public Property EndpointURL As String
        Public Property CNAME As String
        Public Property Status As String
        Public Property HealthStatus As String
        Public Property DateCreated As Date?
        Public Property DateUpdated As Date?
        Public Property PlatformArn As String
        Public Property SolutionStackName As String
    End Class

    ''' <summary>
    ''' No Triggers, Queues or LaunchTemplates lists, which the SDK class has.
    ''' </summary>
    Public Class EnvironmentResourceDescription
        Public Property EnvironmentName As String
        Public Property Instances As List(Of Instance)
        Public Property LoadBalancers As List(Of LoadBalancer)
        Public Property AutoScalingGroups As List(Of AutoScalingGroup)
        Public Property LaunchConfigurations As List(Of LaunchConfiguration)
    End Class

    Public Class Instance
        Public Property Id As String
    End Class
    Public Class LoadBalancer
        Public Property Name As String
    End Class
    Public Class AutoScalingGroup
        Public Property Name As String
    End Class
    Public Class LaunchConfiguration
        Public Property Name As String
    End Class

    ''' <summary>
    ''' Lacks the SDK's list fields such as SupportedTierList, ProgrammingLanguages, Frameworks and
    ''' CustomAmiList.
    ''' </summary>
    Public Class PlatformDescription
        Public Property PlatformArn As String
        Public Property PlatformName As String
        Public Property PlatformCategory As String
        Public Property PlatformLifecycleState As String
        Public Property PlatformStatus As String
        Public Property SolutionStackName As String
        Public Property Description As String
        Public Property Maintainer As String
        Public Property OperatingSystemName As String
        Public Property OperatingSystemVersion As String
        Public Property PlatformBranchLifecycleState As String
        Public Property PlatformBranchName As String
        Public Property PlatformOwner As String
        Public Property PlatformVersion As String
        Public Property DateCreated As Date?
        Public Property DateUpdated As Date?
    End Class

    Public Class DescribeApplicationsRequest
    End Class
    Public Class DescribeApplicationsResponse
        Public Property Applications As List(Of ApplicationDescription)
    End Class

    ''' <summary>
    ''' Only these two filters exist here; the SDK request can also filter by environment IDs, names
    ''' and version label and set MaxRecords.
    ''' </summary>
    Public Class DescribeEnvironmentsRequest
        Public Property ApplicationName As String
        Public Property NextToken As String
    End Class
    Public Class DescribeEnvironmentsResponse
        Public Property Environments As List(Of EnvironmentDescription)
        Public Property NextToken As String
    End Class

    Public Class DescribeEnvironmentResourcesRequest
        Public Property EnvironmentId As String
        Public Property EnvironmentName As String
    End Class
    Public Class DescribeEnvironmentResourcesResponse
        Public Property EnvironmentResources As EnvironmentResourceDescription
    End Class

    Public Class DescribePlatformVersionRequest
        Public Property PlatformArn As String
    End Class
    Public Class DescribePlatformVersionResponse
        Public Property PlatformDescription As PlatformDescription
    End Class

End Namespace
