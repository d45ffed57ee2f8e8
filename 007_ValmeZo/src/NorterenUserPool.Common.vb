' Lazily builds and caches the user pool for the issuer and, from it, a desktop application client
' that uses the local URI for its login and logout callbacks. Construction goes through [Try] with
' a Nothing fallback, so either property can return Nothing. A Nothing result is not kept, so the
' next read tries again.
Imports Sydadex.Sql

Public MustInherit Class NorterenUserPool
    Implements IStatic

    Public Const CLIENT_ID = "YOUR_CLIENT_ID"

    Private Shared _Pool As CognitoUserPool

    Private Shared _DesktopApplicationClient As DesktopCognitoApplicationClient

    Public Shared ReadOnly IssuerUrl As Uri = "https://cognito-idp.eu-west-1.amazonaws.com/YOUR_USER_POOL_ID".ToUri()

    Private Shared _LocalUri As Uri = "http://localhost:34020/".ToUri()

    Public Shared ReadOnly Property Pool As CognitoUserPool
        Get

            If _Pool Is Nothing Then

                _Pool = [Try](Function() New CognitoUserPool("norteren", "YOUR_USER_POOL_ID"), Nothing)

            End If

            Return _Pool

        End Get
    End Property

    Public Shared ReadOnly Property LocalUri As Uri
        Get
            Return _LocalUri
        End Get
    End Property

    Public Shared ReadOnly Property DesktopApplicationClient As DesktopCognitoApplicationClient
        Get

            ' The client is only attempted once the pool exists; without a pool the property stays
            ' Nothing.
            If _DesktopApplicationClient Is Nothing AndAlso Pool IsNot Nothing Then

                _DesktopApplicationClient = [Try](Function() CreateDesktopApplicationClient(), Nothing)

            End If

            Return _DesktopApplicationClient

        End Get
    End Property

    Private Shared Function CreateDesktopApplicationClient() As DesktopCognitoApplicationClient

        ' Login returns to LocalUri itself and logout to its "logout" path.
        Return New DesktopCognitoApplicationClient(Pool) With
        {
            .ClientId = CLIENT_ID,
            .LoginCallback = LocalUri,
            .LogoutCallback = LocalUri.CombineUrl("logout")
        }

    End Function

    Protected Sub New()

    End Sub

End Class
