' Calls the Norteren web API. Every request helper resolves its path against Uris.ApiNorterenUri
' through GetUrl and sends AuthorizationHeader with it. The public operations for home data,
' followers, events and users choose a path and verb. They rely on these overrides to serialize
' the body to JSON and deserialize the response. Token validation runs on a client built with the
' private constructor, and its errors are turned into an ExecutionResult. Two exception types
' cover a missing token and an invalid one.
Imports System.Text.Json
Imports Sydadex.API.Norteren
Imports Sydadex.Sql

Partial Public Class NorterenClient
    Inherits NorterenControllerClientBase
    Public ReadOnly Property NorterenToken As String
    Public Property AuthorizationHeader As String

    Private Sub New()

    End Sub

    ''' <summary>
    ''' NorterenToken is only stored here, and the request helpers send AuthorizationHeader, which
    ''' this constructor leaves unset.
    ''' </summary>
    Public Sub New(norterenToken As String)
        _NorterenToken = norterenToken
    End Sub

    ''' <summary>
    ''' A null token leaves AuthorizationHeader as Nothing.
    ''' </summary>
    Public Sub New(token As WebToken)
        AuthorizationHeader = token?.AuthorizationHeader
    End Sub

    ''' <summary>
    ''' The home endpoint is read as a raw JsonElement and handed to HomeData to interpret.
    ''' </summary>
    Public Function GetHomeData() As HomeData
        Return New HomeData([Get](Of JsonElement)("home"))
    End Function

    Public Function GetProjectFollowers(projectId As String) As IEnumerable(Of NorterenFollower)
        Return [Get](Of IEnumerable(Of NorterenFollower))($"followers/project/{projectId}")
    End Function

    ''' <summary>
    ''' Only Follower is filled in, and the follower the server returns is deserialized as the
    ''' result.
    ''' </summary>
    Public Overloads Function AddFollower(projectId As String, username As String) As NorterenFollower
        Return Post(Of NorterenFollower, NorterenFollower)($"project/{projectId}/users", New NorterenFollower With {.Follower = username})
    End Function

    ''' <summary>
    ''' The delete response is deserialized as a list of followers rather than a message.
    ''' </summary>
    Public Function DeleteFollower(projectId As String, username As String) As IEnumerable(Of NorterenFollower)
        Return Delete(Of IEnumerable(Of NorterenFollower))($"project/{projectId}/users/{username}")
    End Function

    Public Function UpdateFollower(projectId As String, obj As NorterenFollower) As NorterenFollower
        Return Put(Of NorterenFollower, NorterenFollower)($"project/{projectId}/users", obj)
    End Function

    Public Overloads Function UpdateEvent(owner As String, shortName As String, eventId As String, ev As Sydadex.API.Norteren.NorterenEvent) As Sydadex.API.Norteren.NorterenEvent
        Return Put(Of Sydadex.API.Norteren.NorterenEvent, Sydadex.API.Norteren.NorterenEvent)($"event/{owner}/{shortName}/{eventId}", ev)
    End Function

    Public Function InsertEvent(owner As String, shortName As String, ev As Sydadex.API.Norteren.NorterenEvent) As Sydadex.API.Norteren.NorterenEvent
        Return Post(Of Sydadex.API.Norteren.NorterenEvent, Sydadex.API.Norteren.NorterenEvent)($"event/{owner}/{shortName}", ev)
    End Function

    Public Overloads Function DeleteEvent(ev As Sydadex.API.Norteren.NorterenEvent) As JsonMessage
        ' The event is addressed by its NorterenId and Id, so ev must not be null.
        Return Delete(Of JsonMessage)($"event/{ev.NorterenId}/{ev.Id}")
    End Function

    Public Function GetUserByMail(mail As String) As NorterenUser
        Return [Get](Of NorterenUser)($"/find-user/{mail}")
    End Function

    ''' <summary>
    ''' A null project and a web error whose message contains "NotFound" both become
    ''' InvalidNorterenTokenException, while other web errors propagate unchanged.
    ''' </summary>
    Private Function InternalValidateProjectToken(token As String) As String
        Try
            Dim p = [Get](Of NorterenProject)($"project/validate-token/{token}")
            If p IsNot Nothing Then
                ' The success text is a localized template with the project's Name put into it.
                Return String.Format(Language.Literals.IsAValidTokenOfTheProjectParameterBetweenQuotes, p.Name)
            Else
                Throw New InvalidNorterenTokenException(Language.Literals.InvalidToken)
            End If
        Catch ex As SydadexWebException
            If ex.Message.Contains("NotFound") Then
                Throw New InvalidNorterenTokenException(Language.Literals.InvalidToken)
            Else
                Throw
            End If
        End Try
    End Function

    ''' <summary>
    ''' Any failure, including InvalidNorterenTokenException, comes back as an ExecutionResult built
    ''' from the exception instead of being thrown. The client it uses sends no authorization
    ''' header.
    ''' </summary>
    Public Shared Function ValidateProjectToken(token As String) As ExecutionResult
        Try
            Dim cli As New NorterenClient
            Dim r = cli.InternalValidateProjectToken(token)

            Return New ExecutionResult(r, Sydadex.Sql.MessageStyle.Success)
        Catch ex As Exception
            Return New ExecutionResult(ex)
        End Try
    End Function

    Private Function GetUrl(path As String) As Uri
        Return Uris.ApiNorterenUri.CombineUrl(path)
    End Function

    ''' <summary>
    ''' Unlike the other verbs, deserialization into T is left to HttpGet.
    ''' </summary>
    Public Overrides Function [Get](Of T)(path As String) As T
        Return GetUrl(path).HttpGet(Of T)(AuthorizationHeader)
    End Function

    Public Overrides Function Delete(Of T)(path As String) As T
        Return GetUrl(path).HttpDelete(AuthorizationHeader).JsonDeserialize(Of T)
    End Function

    ''' <summary>
    ''' When obj is Nothing, the body sent is Nothing instead of serialized JSON. The response text
    ''' is deserialized into T2.
    ''' </summary>
    Public Overrides Function Post(Of T1, T2)(path As String, Optional obj As T1 = Nothing) As T2
        Return GetUrl(path).HttpPost(obj?.JsonSerialize, MimeType.ApplicationJson, AuthorizationHeader).JsonDeserialize(Of T2)
    End Function

    Public Overrides Function Put(Of T1, T2)(path As String, Optional obj As T1 = Nothing) As T2
        Return GetUrl(path).HttpPut(obj?.JsonSerialize, MimeType.ApplicationJson, AuthorizationHeader).JsonDeserialize(Of T2)
    End Function
End Class

''' <summary>
''' Raised with a fixed localized message saying that both the Norteren id and the token must be
''' given.
''' </summary>
Public Class NorterenTokenMissingException
    Inherits SydadexException

    Public Sub New()
        MyBase.New(Language.Literals.NorterenIdAndNorterenTokenMustBeSpecified)
    End Sub
End Class

Public Class InvalidNorterenTokenException
    Inherits SydadexException

    Public Sub New(message As String)
        MyBase.New(message)
    End Sub
End Class
