' Stand-in (stubs/AwsServices): not the AWS SDK. IAM client over the query protocol (moto serves it); only the members the program calls.
Imports Amazon.Runtime
Imports Amazon.StandIn
Imports Amazon.IdentityManagement.Model

Namespace Amazon.IdentityManagement

    Public Class AmazonIdentityManagementServiceConfig
        Inherits StandInClientConfig
    End Class

    Public Class AmazonIdentityManagementServiceClient
        Inherits StandInServiceClient

        Private Const Version As String = "2010-05-08"

        Public Sub New(credentials As AWSCredentials, region As RegionEndpoint)
            Me.New(credentials, New AmazonIdentityManagementServiceConfig With {.RegionEndpoint = region})
        End Sub

        Public Sub New(credentials As AWSCredentials, config As AmazonIdentityManagementServiceConfig)
            MyBase.New(credentials, config, "iam", "iam.amazonaws.com", "us-east-1")
        End Sub

        Public Async Function ListUsersAsync(request As ListUsersRequest, Optional ct As Threading.CancellationToken = Nothing) As Task(Of ListUsersResponse)
            Dim r = Await QueryAsync("ListUsers", Version, {KV("Marker", request.Marker), KV("PathPrefix", request.PathPrefix)}, ct)
            Return New ListUsersResponse With {
                .Users = Items(r, "Users").Select(Function(u) New User With {
                    .Arn = Val(u, "Arn"), .CreateDate = ValDate(u, "CreateDate"), .PasswordLastUsed = ValDate(u, "PasswordLastUsed"),
                    .Path = Val(u, "Path"), .UserId = Val(u, "UserId"), .UserName = Val(u, "UserName")}).ToList,
                .IsTruncated = ValBool(r, "IsTruncated"), .Marker = Val(r, "Marker")}
        End Function

        Public Async Function ListRolesAsync(request As ListRolesRequest, Optional ct As Threading.CancellationToken = Nothing) As Task(Of ListRolesResponse)
            Dim r = Await QueryAsync("ListRoles", Version, {KV("Marker", request.Marker), KV("PathPrefix", request.PathPrefix)}, ct)
            Return New ListRolesResponse With {
                .Roles = Items(r, "Roles").Select(Function(x) New Role With {
                    .Arn = Val(x, "Arn"), .CreateDate = ValDate(x, "CreateDate"), .Description = Val(x, "Description"),
                    .MaxSessionDuration = CType(ValLong(x, "MaxSessionDuration"), Integer?), .Path = Val(x, "Path"),
                    .RoleId = Val(x, "RoleId"), .RoleName = Val(x, "RoleName"),
                    .AssumeRolePolicyDocument = Val(x, "AssumeRolePolicyDocument")}).ToList,
                .IsTruncated = ValBool(r, "IsTruncated"), .Marker = Val(r, "Marker")}
        End Function

        Public Async Function ListAccessKeysAsync(request As ListAccessKeysRequest, Optional ct As Threading.CancellationToken = Nothing) As Task(Of ListAccessKeysResponse)
            Dim r = Await QueryAsync("ListAccessKeys", Version, {KV("Marker", request.Marker), KV("UserName", request.UserName)}, ct)
            Return New ListAccessKeysResponse With {
                .AccessKeyMetadata = Items(r, "AccessKeyMetadata").Select(Function(x) New AccessKeyMetadata With {
                    .AccessKeyId = Val(x, "AccessKeyId"), .CreateDate = ValDate(x, "CreateDate"),
                    .Status = Val(x, "Status"), .UserName = Val(x, "UserName")}).ToList,
                .IsTruncated = ValBool(r, "IsTruncated"), .Marker = Val(r, "Marker")}
        End Function

        Public Async Function ListAttachedRolePoliciesAsync(request As ListAttachedRolePoliciesRequest, Optional ct As Threading.CancellationToken = Nothing) As Task(Of ListAttachedRolePoliciesResponse)
            Dim r = Await QueryAsync("ListAttachedRolePolicies", Version, {KV("Marker", request.Marker), KV("RoleName", request.RoleName)}, ct)
            Return New ListAttachedRolePoliciesResponse With {
                .AttachedPolicies = Items(r, "AttachedPolicies").Select(Function(x) New AttachedPolicyType With {
                    .PolicyArn = Val(x, "PolicyArn"), .PolicyName = Val(x, "PolicyName")}).ToList,
                .IsTruncated = ValBool(r, "IsTruncated"), .Marker = Val(r, "Marker")}
        End Function

    End Class

End Namespace

Namespace Amazon.IdentityManagement.Model

    Public Class User
        Public Property Arn As String
        Public Property CreateDate As Date?
        Public Property PasswordLastUsed As Date?
        Public Property Path As String
        Public Property UserId As String
        Public Property UserName As String
    End Class

    Public Class Role
        Public Property Arn As String
        Public Property CreateDate As Date?
        Public Property Description As String
        Public Property MaxSessionDuration As Integer?
        Public Property Path As String
        Public Property RoleId As String
        Public Property RoleName As String
        Public Property AssumeRolePolicyDocument As String
    End Class

    Public Class AccessKeyMetadata
        Public Property AccessKeyId As String
        Public Property CreateDate As Date?
        ''' <summary>
        ''' Status is a plain string here, such as Active. The SDK types it as StatusType, a
        ''' constant class.
        ''' </summary>
        Public Property Status As String
        Public Property UserName As String
    End Class

    Public Class AttachedPolicyType
        Public Property PolicyArn As String
        Public Property PolicyName As String
    End Class

    Public Class ListUsersRequest
        Public Property Marker As String
        Public Property PathPrefix As String
    End Class
    Public Class ListUsersResponse
        Public Property Users As List(Of User)
        Public Property IsTruncated As Boolean?
        Public Property Marker As String
    End Class

    Public Class ListRolesRequest
        Public Property Marker As String
        Public Property PathPrefix As String
    End Class
    Public Class ListRolesResponse
        Public Property Roles As List(Of Role)
        Public Property IsTruncated As Boolean?
        Public Property Marker As String
    End Class

    Public Class ListAccessKeysRequest
        Public Property Marker As String
        Public Property UserName As String
    End Class
    Public Class ListAccessKeysResponse
        Public Property AccessKeyMetadata As List(Of AccessKeyMetadata)
        Public Property IsTruncated As Boolean?
        Public Property Marker As String
    End Class

    Public Class ListAttachedRolePoliciesRequest
        Public Property Marker As String
        Public Property RoleName As String
    End Class
    Public Class ListAttachedRolePoliciesResponse
        Public Property AttachedPolicies As List(Of AttachedPolicyType)
        Public Property IsTruncated As Boolean?
        Public Property Marker As String
    End Class

End Namespace
