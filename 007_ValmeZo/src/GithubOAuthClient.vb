' Implements the GitHub OAuth web flow. LoginUri builds the authorize address the user opens, and
' GitHub sends the browser back to the fixed localhost callback with a code parameter.
' GetTokenFromCodeAsync then trades that code for an access token string. Both endpoints hang off
' GithubLoginOAuthUri, which an environment variable can redirect.
Imports System.Web
Imports Sydadex.Sql

Public Class GithubOAuthClient
    Implements IOAuthLoginClient(Of String)

    ''' <summary>
    ''' When GITHUB_OAUTH_URL is unset, the github.com base is used for both authorize and
    ''' access_token.
    ''' </summary>
    Public Shared ReadOnly GithubLoginOAuthUri As Uri = If(Environment.GetEnvironmentVariable("GITHUB_OAUTH_URL"), "https://github.com/login/oauth/").ToUri
    Public Shared ReadOnly Property LocalCallbackUri As Uri = "http://localhost:34021/".ToUri()
    Private ReadOnly ClientId As String
    Private ReadOnly ClientSecret As String


    Public ReadOnly Property LoginUri As Uri Implements IOAuthLoginClient(Of String).LoginUri
        Get
            ' A new GUID goes into state each time this property is read, so two reads give
            ' different addresses.
            Dim values = New Dictionary(Of String, String) From {
                {"client_id", Me.ClientId},
                {"scope", "repo gist"},
                {"redirect_uri", LoginCallback.ToString()},
                {"state", Maths.NewGuid()}
            }

            Return GithubLoginOAuthUri.CombineUrl("authorize").AddQuery(values)
        End Get
    End Property

    Public ReadOnly Property LoginCallback As Uri = LocalCallbackUri Implements IOAuthLoginClient(Of String).LoginCallback

    Public ReadOnly Property SuccessLoginCodeParamName As String = "code" Implements IOAuthLoginClient(Of String).SuccessLoginCodeParamName

    Public Sub New(clientId As String, clientSecret As String)
        Me.ClientId = clientId
        Me.ClientSecret = clientSecret
    End Sub

    Async Function GetTokenFromCodeAsync(code As String) As Task(Of String) Implements IOAuthLoginClient(Of String).GetTokenFromCodeAsync

        Dim data = New Dictionary(Of String, String) From {
            {"client_id", Me.ClientId},
            {"code", code},
            {"redirect_uri", LoginCallback.ToString}
        }

        ' The secret is only sent when the constructor was given one.
        If ClientSecret IsNot Nothing Then
            data.Add("client_secret", ClientSecret)
        End If


        Dim content = data.ToFormUrlEncodedContent()

        Dim result = Await GithubLoginOAuthUri.CombineUrl("access_token").HttpPostAsync(content, Nothing)

        ' The response body is read as URL-encoded pairs, so a missing access_token key yields
        ' Nothing.
        Dim tokens = HttpUtility.ParseQueryString(result)
        Dim accessToken = tokens("access_token")

        Return accessToken

    End Function

    Public Shared ReadOnly DefaultClient As New GithubOAuthClient("YOUR_GITHUB_CLIENT_ID", "YOUR_GITHUB_CLIENT_SECRET")

End Class
