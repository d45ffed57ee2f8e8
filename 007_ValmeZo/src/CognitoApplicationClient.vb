Imports System.Net.Http
Imports System.Text.Json
Imports Sydadex.Sql

''' <summary>
''' Base for Cognito hosted-UI clients. Subclasses decide how a user signs in interactively and
''' where a saved token is read back from.
''' </summary>
Public MustInherit Class CognitoApplicationClient
    Implements IOAuthLoginClient(Of WebToken)
    Implements IOAuthLogoutClient

    Public MustOverride Function Authenticate() As Task(Of WebToken)

    Public MustOverride Function ReadToken() As WebToken

    ''' <summary>
    ''' The Cognito User Pool used for identifying / authenticating the user.
    ''' </summary>
    Private ReadOnly Property UserPool As CognitoUserPool

    ''' <summary>
    ''' Issued from the App Integration / App client tab, see 'ID column' of the user pool's App clients page.
    ''' </summary>
    Public Property ClientId As String
    ''' <summary>
    ''' Optional, if empty other properties should be set in SecurePreferences
    ''' </summary>
    Public Property ClientSecret As String

    ''' <summary>
    ''' In the App Integration -> Cognito Domain -> App client -> Hosted UI -> Login pages<br/>
    ''' can be specified.<br/>
    ''' If the login process should open 'SydadexUI' use <see href="cronoui://loginredirect"/>
    ''' </summary>
    Public Property LogoutCallback As Uri Implements IOAuthLogoutClient.LogoutCallback

    ''' <summary>
    ''' In the App Integration -> Cognito Domain -> App client -> Hosted UI -> Login pages<br/>
    ''' can be specified.<br/>
    ''' If the login process should open 'SydadexUI' use <see href="cronoui://loginredirect">cronoui://loginredirect</see>
    ''' </summary>
    Public Property LoginCallback As Uri Implements IOAuthLoginClient(Of WebToken).LoginCallback

    Public Sub New(userPool As Object)
        Me.UserPool = userPool
    End Sub

    Public ReadOnly Property CognitoUri As Uri
        Get
            Return UserPool.CognitoUri
        End Get
    End Property

#Region "Validation"

    Public Function IsValid(token As String) As Boolean

        If token Is Nothing Then Return False

        Return UserPool.IsValid(token)

    End Function

    Public Function IsValid(token As WebToken) As Boolean

        ' A missing token or access token counts as invalid without asking the user pool.
        If token?.AccessToken Is Nothing Then Return False

        Return IsValid(token.AccessToken)

    End Function

#End Region

    ''' <summary>
    ''' Blocks the calling thread until the token endpoint answers. Only the client id and refresh
    ''' token are sent; no secret is added here.
    ''' </summary>
    Public Function Refresh(refreshToken As String) As WebToken

        ' Prepare the token request body
        Dim data = New Dictionary(Of String, String) From {
            {"grant_type", "refresh_token"},
            {"client_id", Me.ClientId},
            {"refresh_token", refreshToken}
        }

        Dim content = data.ToFormUrlEncodedContent()

        Dim result = Me.CognitoUri.CombineUrl("oauth2/token").HttpPostAsync(Of HttpContent, JsonElement)(content, CType(Nothing, String)).SyncResult()

        Return result.ToWebToken()

    End Function

#Region "OAuth methods"

    Public ReadOnly Property LoginUri As Uri Implements IOAuthLoginClient(Of WebToken).LoginUri
        Get
            ' Scopes are space-separated. LoginCallback has to be set before this is read, or
            ' LoginCallback.ToString() fails on Nothing.
            Dim values = New Dictionary(Of String, String) From {
                {"client_id", Me.ClientId},
                {"response_type", "code"},
                {"scope", "email openid phone"},
                {"redirect_uri", LoginCallback.ToString()}
            }

            Return Me.CognitoUri.CombineUrl("login").AddQuery(values)
        End Get
    End Property

    Public ReadOnly Property SuccessLoginCodeParamName As String = "code" Implements IOAuthLoginClient(Of WebToken).SuccessLoginCodeParamName

    ''' <summary>
    ''' Returns the <see cref="WebToken"/> returned by https://CognitoUri/oauth2/token
    ''' </summary>
    ''' <param name="code">Not parsed token returned by</param>
    Public Async Function GetTokenFromCodeAsync(code As String) As Task(Of WebToken) Implements IOAuthLoginClient(Of WebToken).GetTokenFromCodeAsync

        Dim data = New Dictionary(Of String, String) From {
            {"grant_type", "authorization_code"},
            {"client_id", Me.ClientId},
            {"code", code},
            {"redirect_uri", LoginCallback.ToString}
        }

        If ClientSecret IsNot Nothing Then
            data.Add("client_secret", ClientSecret)
        End If

        Dim content = data.ToFormUrlEncodedContent()

        Dim result = Await Me.CognitoUri.CombineUrl("oauth2/token").HttpPostAsync(Of HttpContent, JsonElement)(content, CType(Nothing, String))

        Return result.ToWebToken()

    End Function

    ''' <summary>
    ''' The URL at which the user will logged out.
    ''' </summary>
    Public ReadOnly Property LogoutUri As Uri Implements IOAuthLogoutClient.LogoutUri
        Get
            ' LogoutCallback must be set before this is read.
            Return Me.CognitoUri.CombineUrl("logout").
                        AddQuery("client_id", Me.ClientId).
                        AddQuery("logout_uri", LogoutCallback.ToString)
        End Get
    End Property

#End Region

End Class

Public Class CognitoUserPool
    Inherits AuthenticationIssuer

    ''' <summary>
    ''' <example>
    ''' <c>
    ''' Dim cognito = new CognitoUserPool("MyPool", "eu-west-1_EXAMPLE")
    ''' </c>
    ''' </example>
    ''' </summary>
    ''' <param name="name">
    ''' Identificates the User Pool in the App Client url's (the Cognito domain prefix).
    ''' </param>
    ''' <param name="poolId">
    ''' In the AWS Cognito admin, the ID typed "eu-west-1_EXAMPLE" is found under User Pool Overview / User Pool Information / User Pool ID
    ''' </param>
    Public Sub New(name As String, poolId As String)

        ' The chained constructor runs first, so the name and id are assigned after the issuer and
        ' Region are set.
        MyClass.New(GetIssuerUrl(poolId))

        Me._UserPoolName = name
        Me._UserPoolId = poolId

    End Sub

    Private Sub New(issuer As Uri)
        MyBase.New(issuer)
        ' CognitoUri reads this Region, not the region parsed from the pool id. The two differ
        ' unless Region is set after construction.
        Me.Region = "eu-west-1"
    End Sub

    Private Shared Function GetIssuerUrl(poolId As String) As Uri

        ' Cognito User Pools ID are formatted like 'eu-north-1_XXXXXXXXX'
        ' The Region property is the first part of a Cognito User Pool
        Dim regionName As String = poolId.
            Split("_").
            First()

        Return $"{If(Environment.GetEnvironmentVariable("COGNITO_IDP_URL"), $"https://cognito-idp.{regionName}.amazonaws.com")}/{poolId}".ToUri()

    End Function

    ''' <summary>
    ''' Identificates the User Pool in the App Client url's. 
    ''' </summary>
    Public ReadOnly Property UserPoolId As String

    ''' <inheritdoc cref="UserPoolId"/>
    Public ReadOnly Property UserPoolName As String

    Public Property Region As String

    Public ReadOnly Property CognitoUri As Uri
        Get
            Return If(Environment.GetEnvironmentVariable("COGNITO_AUTH_URL"), $"https://{Me.UserPoolName}.auth.{Me.Region}.amazoncognito.com").ToUri
        End Get
    End Property

End Class
