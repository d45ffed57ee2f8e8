' Gives synchronous access to one AWS account's services. AmazonClient holds the credentials, the
' region and an optional endpoint, and each of its service properties builds a configured SDK
' client and wraps it in a small class. Every wrapper method blocks on the SDK's async call. For
' most listings it repeats the request with the returned token or marker until the service reports
' no more, and gathers all pages into one List. Control flows from AmazonClient through a property
' to a wrapper and its paging loop. Credentials are resolved once and reused, while the region and
' endpoint are read anew whenever a property builds a client.
Imports Amazon
Imports Amazon.Runtime
Imports Amazon.Runtime.CredentialManagement
Imports Amazon.EC2
Imports Amazon.EC2.Model
Imports Amazon.S3
Imports Amazon.S3.Model
Imports Amazon.IdentityManagement
Imports Amazon.IdentityManagement.Model
Imports Amazon.Route53
Imports Amazon.Route53.Model
Imports Amazon.Route53Domains
Imports Amazon.Route53Domains.Model
Imports Amazon.CloudFront
Imports Amazon.CloudFront.Model
Imports Amazon.ElasticBeanstalk
Imports Amazon.ElasticBeanstalk.Model
Imports Amazon.ElasticLoadBalancingV2
Imports Amazon.ElasticLoadBalancingV2.Model
Imports Amazon.Amplify
Imports Amazon.Amplify.Model
Imports Amazon.CognitoIdentityProvider
Imports Amazon.CognitoIdentityProvider.Model
Imports ValmeZo

''' <summary>
''' Credentials, region and endpoint of one AWS account, and the synchronous clients of each service
''' with their paging helpers (every list is read to its last page).
''' </summary>
Public Class AmazonClient

    ''' <summary>
    ''' Backing field; it stays Nothing until the first read of Credentials when no credentials were
    ''' given.
    ''' </summary>
    Private _Credentials As AWSCredentials
    ''' <summary>The given credentials; the SDK's default ones (resolved when first read) when none.</summary>
    Public Property Credentials As AWSCredentials
        Get
            ' The resolved credentials are kept here, so later reads and the clients built from
            ' them share one object; setting Nothing makes the next read resolve the defaults
            ' again.
            If _Credentials Is Nothing Then _Credentials = Amazon.Runtime.Credentials.DefaultAWSCredentialsIdentityResolver.GetCredentials()
            Return _Credentials
        End Get
        Set(value As AWSCredentials)
            _Credentials = value
        End Set
    End Property
    ''' <summary>
    ''' Set by the constructor and read by Configure each time a service client is built, so a
    ''' change affects only clients built afterwards.
    ''' </summary>
    Public Property Region As RegionEndpoint
    ''' <summary>
    ''' Endpoint of the services (the SDK's ServiceURL), for S3-compatible services or a local
    ''' server. Nothing takes the AWS_ENDPOINT_URL setting, and with none the public endpoints.
    ''' </summary>
    Public Property UrlService As String = Environment.GetEnvironmentVariable("AWS_ENDPOINT_URL")

    ''' <summary>The SDK's default credentials and region (environment, profile or instance role).</summary>
    Public Sub New()
        ' Passing Nothing leaves the credentials unresolved and lets the other constructor choose
        ' the region by its fallback rule.
        Me.New(Nothing)
    End Sub

    ''' <summary>
    ''' Chooses credentials by mode, then the region; a profile name is looked up now, so a wrong
    ''' name fails here rather than at the first request.
    ''' </summary>
    Public Sub New(credentials As AmazonCredentials)
        If credentials Is Nothing Then
            ' The SDK's default credentials, resolved when first used.
        ElseIf credentials.Mode = AmazonCredentialsMode.AwsProfile Then
            Dim profileCredentials As AWSCredentials = Nothing
            ' TryGetAWSCredentials searches the SDK's credential profile stores by name and
            ' returns False when none holds the profile, leaving profileCredentials as Nothing.
            If Not New CredentialProfileStoreChain().TryGetAWSCredentials(credentials.ProfileName, profileCredentials) Then
                Throw New Sydadex.Sql.SydadexException($"AWS profile ""{credentials.ProfileName}"" not found.")
            End If
            Me.Credentials = profileCredentials
        Else
            ' Every mode other than AwsProfile builds static credentials from the access key and
            ' secret key as given.
            Me.Credentials = New BasicAWSCredentials(credentials.AccessKey, credentials.SecretKey)
        End If
        ' The null-conditional read gives Nothing when no credentials object was passed, which
        ' takes the same fallback as an empty region.
        Dim regionName = credentials?.Region
        ' Example: Region "us-east-1" gives RegionEndpoint.USEast1; an empty or missing one asks
        ' the SDK's fallback chain (environment, profile, instance data) and uses EUWest1 when
        ' that finds nothing.
        Me.Region = If(String.IsNullOrEmpty(regionName), If(FallbackRegionFactory.GetRegionEndpoint(), RegionEndpoint.EUWest1), RegionEndpoint.GetBySystemName(regionName))
    End Sub

    ''' <summary>Sets the endpoint (when there is one) on a client configuration of the SDK.</summary>
    Friend Function Configure(Of TConfig As ClientConfig)(config As TConfig) As TConfig
        ' Without an endpoint the SDK derives the public host from the region; with one, the
        ' endpoint is used as is and AuthenticationRegion keeps request signing on the configured
        ' region, since a custom host does not name one.
        If String.IsNullOrEmpty(UrlService) Then
            config.RegionEndpoint = Region
        Else
            config.ServiceURL = UrlService
            config.AuthenticationRegion = Region.SystemName
        End If
        Return config
    End Function

    ''' <summary>
    ''' Sets both the region and the endpoint, whether UrlService is empty or not; the service
    ''' properties below reach this overload by passing True as a second argument.
    ''' </summary>
    Friend Function Configure(Of TConfig As Amazon.StandIn.StandInClientConfig)(config As TConfig, dummy As Boolean) As TConfig
        config.RegionEndpoint = Region
        config.ServiceURL = UrlService
        Return config
    End Function

    Public ReadOnly Property EC2 As EC2Client
        Get
            ' Each read builds a new SDK client and wrapper, so a caller making several calls
            ' should keep the returned EC2Client rather than read the property again.
            Return New EC2Client(New AmazonEC2Client(Credentials, Configure(New AmazonEC2Config)))
        End Get
    End Property

    Public ReadOnly Property S3 As S3Client
        Get
            ' Path-style addressing, so buckets also work on S3-compatible services and local servers.
            Return New S3Client(New AmazonS3Client(Credentials, Configure(New AmazonS3Config With {.ForcePathStyle = Not String.IsNullOrEmpty(UrlService)})))
        End Get
    End Property

    Public ReadOnly Property IdentityManagement As IdentityManagementClient
        Get
            ' The extra True argument makes overload resolution choose the two-parameter
            ' Configure; the same holds for every property that follows.
            Return New IdentityManagementClient(New AmazonIdentityManagementServiceClient(Credentials, Configure(New AmazonIdentityManagementServiceConfig, True)))
        End Get
    End Property

    Public ReadOnly Property Route53Client As Route53Client
        Get
            Return New Route53Client(New AmazonRoute53Client(Credentials, Configure(New AmazonRoute53Config, True)))
        End Get
    End Property

    Public ReadOnly Property Route53DomainsClient As Route53DomainsClient
        Get
            Return New Route53DomainsClient(New AmazonRoute53DomainsClient(Credentials, Configure(New AmazonRoute53DomainsConfig, True)))
        End Get
    End Property

    Public ReadOnly Property CloudFront As CloudFrontClient
        Get
            Return New CloudFrontClient(New AmazonCloudFrontClient(Credentials, Configure(New AmazonCloudFrontConfig, True)))
        End Get
    End Property

    Public ReadOnly Property ElasticBeanstalk As ElasticBeanstalkClient
        Get
            Return New ElasticBeanstalkClient(New AmazonElasticBeanstalkClient(Credentials, Configure(New AmazonElasticBeanstalkConfig, True)))
        End Get
    End Property

    Public ReadOnly Property ELB As ELBClient
        Get
            Return New ELBClient(New AmazonElasticLoadBalancingV2Client(Credentials, Configure(New AmazonElasticLoadBalancingV2Config, True)))
        End Get
    End Property

    Public ReadOnly Property Amplify As AmplifyClient
        Get
            Return New AmplifyClient(New AmazonAmplifyClient(Credentials, Configure(New AmazonAmplifyConfig, True)))
        End Get
    End Property

    Public ReadOnly Property CognitoClient As CognitoClient
        Get
            Return New CognitoClient(New AmazonCognitoIdentityProviderClient(Credentials, Configure(New AmazonCognitoIdentityProviderConfig, True)))
        End Get
    End Property

End Class

''' <summary>EC2 lists, every page.</summary>
Public Class EC2Client
    ''' <summary>
    ''' The SDK client that every method here sends its requests through.
    ''' </summary>
    Private ReadOnly Client As AmazonEC2Client
    Public Sub New(client As AmazonEC2Client)
        Me.Client = client
    End Sub

    ''' <summary>
    ''' Each request blocks the calling thread through GetAwaiter.GetResult, which rethrows an SDK
    ''' error as itself rather than wrapped in an AggregateException.
    ''' </summary>
    Public Function DescribeTags() As List(Of TagDescription)
        Dim result As New List(Of TagDescription)
        Dim token As String = Nothing
        ' Do ... Loop While sends at least one request, the first with a Nothing token; the loop
        ' stops once a response returns a null or empty NextToken.
        Do
            Dim resp = Client.DescribeTagsAsync(New DescribeTagsRequest With {.NextToken = token}).GetAwaiter.GetResult
            ' A page without a tag list adds nothing instead of passing Nothing to AddRange.
            If resp.Tags IsNot Nothing Then result.AddRange(resp.Tags)
            token = resp.NextToken
        Loop While Not String.IsNullOrEmpty(token)
        Return result
    End Function

    Public Function DescribeSecurityGroups() As List(Of SecurityGroup)
        Dim result As New List(Of SecurityGroup)
        Dim token As String = Nothing
        Do
            Dim resp = Client.DescribeSecurityGroupsAsync(New DescribeSecurityGroupsRequest With {.NextToken = token}).GetAwaiter.GetResult
            If resp.SecurityGroups IsNot Nothing Then result.AddRange(resp.SecurityGroups)
            token = resp.NextToken
        Loop While Not String.IsNullOrEmpty(token)
        Return result
    End Function

    Public Function DescribeVpcs() As List(Of Vpc)
        Dim result As New List(Of Vpc)
        Dim token As String = Nothing
        Do
            Dim resp = Client.DescribeVpcsAsync(New DescribeVpcsRequest With {.NextToken = token}).GetAwaiter.GetResult
            If resp.Vpcs IsNot Nothing Then result.AddRange(resp.Vpcs)
            token = resp.NextToken
        Loop While Not String.IsNullOrEmpty(token)
        Return result
    End Function

    ''' <summary>The instances of every reservation.</summary>
    Public Function DescribeInstances() As List(Of Amazon.EC2.Model.Instance)
        Dim result As New List(Of Amazon.EC2.Model.Instance)
        Dim token As String = Nothing
        Do
            Dim resp = Client.DescribeInstancesAsync(New DescribeInstancesRequest With {.NextToken = token}).GetAwaiter.GetResult
            ' Instances arrive grouped by reservation; flattening drops the grouping, so the
            ' result holds no reservation data, and a missing reservation list counts as empty.
            For Each reservation In If(resp.Reservations, New List(Of Reservation))
                If reservation.Instances IsNot Nothing Then result.AddRange(reservation.Instances)
            Next
            token = resp.NextToken
        Loop While Not String.IsNullOrEmpty(token)
        Return result
    End Function

    Public Function DescribeInstanceTypes() As List(Of InstanceTypeInfo)
        Dim result As New List(Of InstanceTypeInfo)
        Dim token As String = Nothing
        Do
            Dim resp = Client.DescribeInstanceTypesAsync(New DescribeInstanceTypesRequest With {.NextToken = token}).GetAwaiter.GetResult
            If resp.InstanceTypes IsNot Nothing Then result.AddRange(resp.InstanceTypes)
            token = resp.NextToken
        Loop While Not String.IsNullOrEmpty(token)
        Return result
    End Function

    Public Function DescribeRegions() As List(Of Amazon.EC2.Model.Region)
        ' A single request with no paging; a missing region list gives an empty list rather than
        ' Nothing.
        Dim resp = Client.DescribeRegionsAsync(New DescribeRegionsRequest).GetAwaiter.GetResult
        Return If(resp.Regions, New List(Of Amazon.EC2.Model.Region))
    End Function
End Class

''' <summary>S3 buckets and objects.</summary>
Public Class S3Client
    ''' <summary>
    ''' Public, unlike the clients of the other wrappers, so callers can reach S3 operations that
    ''' are not wrapped here.
    ''' </summary>
    Public ReadOnly Property Client As AmazonS3Client
    Public Sub New(client As AmazonS3Client)
        Me.Client = client
    End Sub

    Public Function ListBuckets() As List(Of S3Bucket)
        ' One request without paging; Nothing from the SDK becomes an empty list.
        Dim resp = Client.ListBucketsAsync(New ListBucketsRequest).GetAwaiter.GetResult
        Return If(resp.Buckets, New List(Of S3Bucket))
    End Function

    Public Sub PutObject(bucket As String, key As String, file As IO.FileInfo, Optional contentType As String = Nothing)
        ' Uploads from the file on disk by its full path rather than from an open stream.
        Dim req As New PutObjectRequest With {.BucketName = bucket, .Key = key, .FilePath = file.FullName}
        If contentType IsNot Nothing Then req.ContentType = contentType
        Client.PutObjectAsync(req).GetAwaiter.GetResult()
    End Sub

    Public Function ExistsObject(bucket As String, key As String) As Boolean
        Try
            ' A metadata (HEAD) request, so the object's content is not downloaded.
            Client.GetObjectMetadataAsync(New GetObjectMetadataRequest With {.BucketName = bucket, .Key = key}).GetAwaiter.GetResult()
            Return True
        Catch ex As AmazonS3Exception When ex.StatusCode = Net.HttpStatusCode.NotFound
            Return False
        End Try
    End Function

    Public Sub DeleteObject(bucket As String, key As String)
        ' S3 answers success for a key that does not exist as well, so deleting twice does not
        ' fail.
        Client.DeleteObjectAsync(New DeleteObjectRequest With {.BucketName = bucket, .Key = key}).GetAwaiter.GetResult()
    End Sub

    ''' <summary>The object's content, read whole into memory.</summary>
    Public Function ReadObject(bucket As String, key As String) As IO.MemoryStream
        ' The response owns the network stream and is disposed on leaving Using, so the content is
        ' copied out first.
        Using resp = Client.GetObjectAsync(New GetObjectRequest With {.BucketName = bucket, .Key = key}).GetAwaiter.GetResult
            Dim result As New IO.MemoryStream
            resp.ResponseStream.CopyTo(result)
            ' Rewound so the caller reads from the first byte instead of from the end the copy
            ' left.
            result.Position = 0
            Return result
        End Using
    End Function

    ''' <summary>Puts the object; with an ACL (public-read for the files everybody downloads), the object gets it.</summary>
    Public Sub WriteObject(bucket As String, key As String, content As IO.Stream, Optional acl As S3CannedACL = Nothing)
        ' AutoCloseStream False leaves the caller's stream open after the upload, and disposing it
        ' stays the caller's task; with acl left Nothing the request carries no canned ACL.
        Client.PutObjectAsync(New PutObjectRequest With {.BucketName = bucket, .Key = key, .InputStream = content, .AutoCloseStream = False, .CannedACL = acl}).GetAwaiter.GetResult()
    End Sub

    ''' <summary>
    ''' Keys under the prefix, every page. With a delimiter, only the keys at that level, and the
    ''' sub-prefixes ("folders") in <paramref name="prefixes"/>.
    ''' </summary>
    Public Function ListKeys(bucket As String, prefix As String, delimiter As String, Optional prefixes As List(Of String) = Nothing) As List(Of String)
        Dim result As New List(Of String)
        Dim token As String = Nothing
        ' Example: keys "a/x.txt" and "a/b/y.txt" with prefix "a/" and delimiter "/" give
        ' ["a/x.txt"] and add "a/b/" to prefixes; with delimiter Nothing both keys come back and
        ' no prefixes do.
        Do
            Dim resp = Client.ListObjectsV2Async(New ListObjectsV2Request With {.BucketName = bucket, .Prefix = prefix, .Delimiter = delimiter, .ContinuationToken = token}).GetAwaiter.GetResult
            If resp.S3Objects IsNot Nothing Then result.AddRange(resp.S3Objects.Select(Function(o) o.Key))
            ' Prefixes are appended to the caller's list, so items already in it stay; without a
            ' list the sub-prefixes are dropped.
            If prefixes IsNot Nothing AndAlso resp.CommonPrefixes IsNot Nothing Then prefixes.AddRange(resp.CommonPrefixes)
            ' The continuation token is followed only while IsTruncated is True; a missing flag
            ' counts as False and ends the loop after this page.
            token = If(resp.IsTruncated.GetValueOrDefault, resp.NextContinuationToken, Nothing)
        Loop While token IsNot Nothing
        Return result
    End Function
End Class

''' <summary>IAM lists, every page.</summary>
Public Class IdentityManagementClient
    Private ReadOnly Client As AmazonIdentityManagementServiceClient
    Public Sub New(client As AmazonIdentityManagementServiceClient)
        Me.Client = client
    End Sub

    ''' <summary>
    ''' Pages by Marker: the response's Marker is sent back while IsTruncated is True.
    ''' </summary>
    Public Function ListUsers() As List(Of Amazon.IdentityManagement.Model.User)
        Dim result As New List(Of Amazon.IdentityManagement.Model.User)
        Dim marker As String = Nothing
        Do
            Dim resp = Client.ListUsersAsync(New Amazon.IdentityManagement.Model.ListUsersRequest With {.Marker = marker}).GetAwaiter.GetResult
            result.AddRange(resp.Users)
            ' A missing IsTruncated counts as False, so the loop ends even when a Marker is
            ' present.
            marker = If(resp.IsTruncated.GetValueOrDefault, resp.Marker, Nothing)
        Loop While marker IsNot Nothing
        Return result
    End Function

    Public Function ListRoles() As List(Of Role)
        Dim result As New List(Of Role)
        Dim marker As String = Nothing
        Do
            Dim resp = Client.ListRolesAsync(New ListRolesRequest With {.Marker = marker}).GetAwaiter.GetResult
            result.AddRange(resp.Roles)
            marker = If(resp.IsTruncated.GetValueOrDefault, resp.Marker, Nothing)
        Loop While marker IsNot Nothing
        Return result
    End Function

    ''' <summary>The access keys of every user.</summary>
    Public Function ListAccessKeys() As List(Of AccessKeyMetadata)
        Dim result As New List(Of AccessKeyMetadata)
        ' One full ListUsers pass, then a separate paged listing per user, so the number of
        ' requests grows with the number of users.
        For Each user In ListUsers()
            Dim marker As String = Nothing
            Do
                Dim resp = Client.ListAccessKeysAsync(New ListAccessKeysRequest With {.UserName = user.UserName, .Marker = marker}).GetAwaiter.GetResult
                result.AddRange(resp.AccessKeyMetadata)
                marker = If(resp.IsTruncated.GetValueOrDefault, resp.Marker, Nothing)
            Loop While marker IsNot Nothing
        Next
        Return result
    End Function

    Public Function AttachedRolePolicies(role As Role) As List(Of AttachedPolicyType)
        Dim result As New List(Of AttachedPolicyType)
        Dim marker As String = Nothing
        Do
            ' The role is identified by its name alone; no other Role field is read.
            Dim resp = Client.ListAttachedRolePoliciesAsync(New ListAttachedRolePoliciesRequest With {.RoleName = role.RoleName, .Marker = marker}).GetAwaiter.GetResult
            result.AddRange(resp.AttachedPolicies)
            marker = If(resp.IsTruncated.GetValueOrDefault, resp.Marker, Nothing)
        Loop While marker IsNot Nothing
        Return result
    End Function
End Class

''' <summary>Route 53 hosted zones and record sets, every page.</summary>
Public Class Route53Client
    Private ReadOnly Client As AmazonRoute53Client
    Public Sub New(client As AmazonRoute53Client)
        Me.Client = client
    End Sub

    Public Function ListHostedZones() As List(Of HostedZone)
        Dim result As New List(Of HostedZone)
        Dim marker As String = Nothing
        Do
            Dim resp = Client.ListHostedZonesAsync(New ListHostedZonesRequest With {.Marker = marker}).GetAwaiter.GetResult
            result.AddRange(resp.HostedZones)
            ' Route 53 gives the next page's start in NextMarker, not in Marker as IAM does.
            marker = If(resp.IsTruncated.GetValueOrDefault, resp.NextMarker, Nothing)
        Loop While marker IsNot Nothing
        Return result
    End Function

    Public Function ListResourceRecordSets(zone As HostedZone) As List(Of ResourceRecordSet)
        Dim result As New List(Of ResourceRecordSet)
        Dim req As New ListResourceRecordSetsRequest With {.HostedZoneId = zone.Id}
        Do
            Dim resp = Client.ListResourceRecordSetsAsync(req).GetAwaiter.GetResult
            result.AddRange(resp.ResourceRecordSets)
            ' Record sets have no single token: a truncated page gives the name, type and
            ' identifier of the next set, and all three go into a fresh request for the same zone.
            If Not resp.IsTruncated.GetValueOrDefault Then Exit Do
            req = New ListResourceRecordSetsRequest With {.HostedZoneId = zone.Id, .StartRecordName = resp.NextRecordName,
                                                          .StartRecordType = resp.NextRecordType, .StartRecordIdentifier = resp.NextRecordIdentifier}
        Loop
        Return result
    End Function
End Class

''' <summary>Registered domains, every page.</summary>
Public Class Route53DomainsClient
    Private ReadOnly Client As AmazonRoute53DomainsClient
    Public Sub New(client As AmazonRoute53DomainsClient)
        Me.Client = client
    End Sub

    Public Function ListDomains() As List(Of DomainSummary)
        Dim result As New List(Of DomainSummary)
        Dim marker As String = Nothing
        Do
            Dim resp = Client.ListDomainsAsync(New ListDomainsRequest With {.Marker = marker}).GetAwaiter.GetResult
            result.AddRange(resp.Domains)
            ' There is no truncation flag here; a null or empty NextPageMarker ends paging.
            marker = resp.NextPageMarker
        Loop While Not String.IsNullOrEmpty(marker)
        Return result
    End Function
End Class

''' <summary>CloudFront distributions, every page.</summary>
Public Class CloudFrontClient
    Private ReadOnly Client As AmazonCloudFrontClient
    Public Sub New(client As AmazonCloudFrontClient)
        Me.Client = client
    End Sub

    Public Function ListDistributions() As List(Of DistributionSummary)
        Dim result As New List(Of DistributionSummary)
        Dim marker As String = Nothing
        Do
            ' The paging data sits in DistributionList rather than in the response itself, so
            ' Items and NextMarker are read from that list.
            Dim list = Client.ListDistributionsAsync(New ListDistributionsRequest With {.Marker = marker}).GetAwaiter.GetResult.DistributionList
            result.AddRange(list.Items)
            marker = If(list.IsTruncated.GetValueOrDefault, list.NextMarker, Nothing)
        Loop While marker IsNot Nothing
        Return result
    End Function
End Class

''' <summary>Elastic Beanstalk applications, environments, their resources and platforms.</summary>
Public Class ElasticBeanstalkClient
    Private ReadOnly Client As AmazonElasticBeanstalkClient
    Public Sub New(client As AmazonElasticBeanstalkClient)
        Me.Client = client
    End Sub

    Public Function DescribeApplications() As List(Of ApplicationDescription)
        ' One request without paging; the list is returned as the SDK gives it.
        Return Client.DescribeApplicationsAsync(New DescribeApplicationsRequest).GetAwaiter.GetResult.Applications
    End Function

    ''' <summary>The environments of every application.</summary>
    Public Function ListApplicationEnvironments() As List(Of EnvironmentDescription)
        Dim result As New List(Of EnvironmentDescription)
        Dim token As String = Nothing
        Do
            ' Paged by NextToken; the request names no application or environment, so nothing
            ' filters the listing.
            Dim resp = Client.DescribeEnvironmentsAsync(New DescribeEnvironmentsRequest With {.NextToken = token}).GetAwaiter.GetResult
            result.AddRange(resp.Environments)
            token = resp.NextToken
        Loop While Not String.IsNullOrEmpty(token)
        Return result
    End Function

    Public Function EnvironmentResources(env As EnvironmentDescription) As EnvironmentResourceDescription
        ' Sends the environment ID when there is one and the name only when the ID is Nothing, so
        ' the request carries one identifier.
        Return Client.DescribeEnvironmentResourcesAsync(New DescribeEnvironmentResourcesRequest With {.EnvironmentId = env.EnvironmentId, .EnvironmentName = If(env.EnvironmentId Is Nothing, env.EnvironmentName, Nothing)}).GetAwaiter.GetResult.EnvironmentResources
    End Function

    Public Function DescribePlatform(platformArn As String) As PlatformDescription
        ' Looks up one platform version by its ARN and returns the response's PlatformDescription.
        Return Client.DescribePlatformVersionAsync(New DescribePlatformVersionRequest With {.PlatformArn = platformArn}).GetAwaiter.GetResult.PlatformDescription
    End Function
End Class

''' <summary>Elastic Load Balancing v2 load balancers and listeners, every page.</summary>
Public Class ELBClient
    Private ReadOnly Client As AmazonElasticLoadBalancingV2Client
    Public Sub New(client As AmazonElasticLoadBalancingV2Client)
        Me.Client = client
    End Sub

    Public Function LoadBalancers() As List(Of Amazon.ElasticLoadBalancingV2.Model.LoadBalancer)
        Dim result As New List(Of Amazon.ElasticLoadBalancingV2.Model.LoadBalancer)
        Dim marker As String = Nothing
        Do
            Dim resp = Client.DescribeLoadBalancersAsync(New DescribeLoadBalancersRequest With {.Marker = marker}).GetAwaiter.GetResult
            result.AddRange(resp.LoadBalancers)
            ' Paging ends when NextMarker is null or empty; this API has no truncation flag.
            marker = resp.NextMarker
        Loop While Not String.IsNullOrEmpty(marker)
        Return result
    End Function

    ''' <summary>The listeners of every load balancer.</summary>
    Public Function AllListeners() As List(Of Listener)
        Dim result As New List(Of Listener)
        ' The load balancers are read in full first, then each one's listeners are paged
        ' separately.
        For Each lb In LoadBalancers()
            Dim marker As String = Nothing
            Do
                Dim resp = Client.DescribeListenersAsync(New DescribeListenersRequest With {.LoadBalancerArn = lb.LoadBalancerArn, .Marker = marker}).GetAwaiter.GetResult
                result.AddRange(resp.Listeners)
                marker = resp.NextMarker
            Loop While Not String.IsNullOrEmpty(marker)
        Next
        Return result
    End Function
End Class

''' <summary>Amplify apps and their domain associations, every page.</summary>
Public Class AmplifyClient
    Private ReadOnly Client As AmazonAmplifyClient
    Public Sub New(client As AmazonAmplifyClient)
        Me.Client = client
    End Sub

    Public Function ListApps() As List(Of App)
        Dim result As New List(Of App)
        Dim token As String = Nothing
        Do
            Dim resp = Client.ListAppsAsync(New ListAppsRequest With {.NextToken = token}).GetAwaiter.GetResult
            result.AddRange(resp.Apps)
            token = resp.NextToken
        Loop While Not String.IsNullOrEmpty(token)
        Return result
    End Function

    Public Function ListDomainAssociations(appId As String) As List(Of DomainAssociation)
        Dim result As New List(Of DomainAssociation)
        Dim token As String = Nothing
        Do
            ' Paged per app; each request repeats the AppId along with the latest token.
            Dim resp = Client.ListDomainAssociationsAsync(New ListDomainAssociationsRequest With {.AppId = appId, .NextToken = token}).GetAwaiter.GetResult
            result.AddRange(resp.DomainAssociations)
            token = resp.NextToken
        Loop While Not String.IsNullOrEmpty(token)
        Return result
    End Function
End Class

''' <summary>Users of a Cognito user pool, every page.</summary>
Public Class CognitoClient
    Private ReadOnly Client As AmazonCognitoIdentityProviderClient
    Public Sub New(client As AmazonCognitoIdentityProviderClient)
        Me.Client = client
    End Sub

    Public Function ListUsers(poolId As String) As List(Of UserType)
        Dim result As New List(Of UserType)
        Dim token As String = Nothing
        Do
            ' Cognito uses PaginationToken in both request and response, and the pool ID is
            ' repeated on each page.
            Dim resp = Client.ListUsersAsync(New Amazon.CognitoIdentityProvider.Model.ListUsersRequest With {.UserPoolId = poolId, .PaginationToken = token}).GetAwaiter.GetResult
            result.AddRange(resp.Users)
            token = resp.PaginationToken
        Loop While Not String.IsNullOrEmpty(token)
        Return result
    End Function
End Class
