#Region "Imports"

Imports System.Text.Json.Serialization
Imports ValmeZo.Language

#End Region

''' <summary>
''' T is whatever token type a client returns from the code exchange.
''' </summary>
Public Interface IOAuthLoginClient(Of T)

    Function GetTokenFromCodeAsync(code As String) As Threading.Tasks.Task(Of T)

End Interface

Public Interface IOAuthLogoutClient

    ReadOnly Property LogoutUri As Uri

End Interface
