' Stand-in (stubs/AwsServices): not the AWS SDK. Cognito user pools client over the JSON 1.1 protocol (moto serves it); only the members the program calls.
Imports Amazon.Runtime
Imports Amazon.StandIn
Imports Amazon.CognitoIdentityProvider.Model

Namespace Amazon.CognitoIdentityProvider

    Public Class AmazonCognitoIdentityProviderConfig
        Inherits StandInClientConfig
    End Class

    Public Class AmazonCognitoIdentityProviderClient
        Inherits StandInServiceClient

        Public Sub New(credentials As AWSCredentials, region As RegionEndpoint)
            Me.New(credentials, New AmazonCognitoIdentityProviderConfig With {.RegionEndpoint = region})
        End Sub

        Public Sub New(credentials As AWSCredentials, config As AmazonCognitoIdentityProviderConfig)
            MyBase.New(credentials, config, "cognito-idp", "cognito-idp")
        End Sub

        Public Async Function ListUsersAsync(request As ListUsersRequest, Optional ct As Threading.CancellationToken = Nothing) As Task(Of ListUsersResponse)
            Dim body As New Dictionary(Of String, Object) From {{"UserPoolId", request.UserPoolId}}
            If request.PaginationToken IsNot Nothing Then body("PaginationToken") = request.PaginationToken
            Dim r = Await JsonAsync("AWSCognitoIdentityProviderService.ListUsers", body, ct)
            Return New ListUsersResponse With {
                .Users = Arr(r, "Users").Select(Function(u) New UserType With {
                    .Username = Str(u, "Username"), .UserStatus = Str(u, "UserStatus"), .Enabled = Bool(u, "Enabled"),
                    .UserCreateDate = JDate(u, "UserCreateDate"), .UserLastModifiedDate = JDate(u, "UserLastModifiedDate"),
                    .Attributes = Arr(u, "Attributes").Select(Function(a) New AttributeType With {
                        .Name = Str(a, "Name"), .Value = Str(a, "Value")}).ToList}).ToList,
                .PaginationToken = Str(r, "PaginationToken")}
        End Function

    End Class

End Namespace

Namespace Amazon.CognitoIdentityProvider.Model

    Public Class UserType
        Public Property Username As String
        Public Property UserStatus As String
        Public Property Enabled As Boolean?
        Public Property UserCreateDate As Date?
        Public Property UserLastModifiedDate As Date?
        Public Property Attributes As List(Of AttributeType)
    End Class

    Public Class AttributeType
        Public Property Name As String
        Public Property Value As String
    End Class

    ''' <summary>
    ''' Sends only the pool and token; the SDK request also takes Filter, Limit and AttributesToGet,
    ''' which are absent here, so every user in the pool is listed page by page.
    ''' </summary>
    Public Class ListUsersRequest
        Public Property UserPoolId As String
        Public Property PaginationToken As String
    End Class
    Public Class ListUsersResponse
        Public Property Users As List(Of UserType)
        Public Property PaginationToken As String
    End Class

End Namespace
