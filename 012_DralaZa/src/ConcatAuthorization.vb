''' <summary>
''' Pairs an access token with an id token. The username comes from the access token and the mail
''' from the id token, and each is Nothing when its token is Nothing.
''' </summary>
Public Class ConcatAuthorization

    Public Sub New(accessToken As String, idToken As String)
        Me.AccesToken = accessToken
        Me.IdToken = idToken
    End Sub

    Public Property AccesToken As String
    Public Property IdToken As String

    Public ReadOnly Property Username As String
        Get
            Return AccesToken?.JwtWebTokenUserName
        End Get
    End Property

    Public ReadOnly Property Mail As String
        Get
            Return IdToken?.JwtWebTokenEmail
        End Get
    End Property


End Class
