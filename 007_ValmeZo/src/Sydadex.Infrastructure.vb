#Region "Imports"

Imports System.Text.Json.Serialization
Imports ValmeZo.Language

#End Region

''' <summary>
''' T is whatever token type a client returns from the code exchange.
''' </summary>
Public Interface IOAuthLoginClient(Of T)

    Function GetTokenFromCodeAsync(code As String) As Threading.Tasks.Task(Of T)
    ''' <summary>Where the sign-in page redirects with the code (DesktopOAuthFlow listens on it).</summary>
    ReadOnly Property LoginCallback As Uri
    ReadOnly Property LoginUri As Uri
    ''' <summary>The redirect's query parameter that carries the code.</summary>
    ReadOnly Property SuccessLoginCodeParamName As String

End Interface

Public Interface IOAuthLogoutClient

    ReadOnly Property LogoutUri As Uri
    ReadOnly Property LogoutCallback As Uri

End Interface
