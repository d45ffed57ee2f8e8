' Defines the API's exceptions, each with a localized message and an HTTP status. The abstract
' base returns 500 Internal Server Error. The assistant, thread and method not-found variants
' override it to 404. The chat parsing and query execution variants keep 500 and wrap the causing
' exception as the inner exception.
Imports System.Net
Imports Sydadex.Sql

Public MustInherit Class ApiException2
    Inherits CronoException

    Public Sub New(msg As String, Optional innerException As Exception = Nothing)
        MyBase.New(msg, innerException, False)
    End Sub

    ''' <summary>
    ''' Overridable so each subclass can choose its own HTTP status, with 500 as the fallback.
    ''' </summary>
    Public Overridable Function StatusCode() As HttpStatusCode
        Return HttpStatusCode.InternalServerError
    End Function

End Class

Public Class ParseChatException
    Inherits ApiException2

    Public Sub New(ex As Exception)
        MyBase.New(Language.Literals.TheQueryGeneratedByTheAgentIsInvalid, ex)
    End Sub
End Class

Public Class ExecuteQueryChatException
    Inherits ApiException2

    Public Sub New(ex As Exception)
        MyBase.New(Language.Literals.AnUnexpectedProblemOccurredWhileExecutingTheDatabaseQuery, ex)
    End Sub
End Class

Public Class AssistantNotFoundException
    Inherits ApiException2

    Public Sub New(guid As String)
        ' The guid fills the placeholder in the localized format string.
        MyBase.New(String.Format(Language.Literals.TheRequestedAssistantDoesNotExistParameterBetweenParentheses, guid))
    End Sub

    Public Overrides Function StatusCode() As HttpStatusCode
        Return HttpStatusCode.NotFound
    End Function
End Class

Public Class ThreadNotFoundException
    Inherits ApiException2

    Public Sub New(guid As String)
        MyBase.New(String.Format(Language.Literals.TheRequestedConversationDoesNotExistParameterBetweenParentheses, guid))
    End Sub

    Public Overrides Function StatusCode() As HttpStatusCode
        Return HttpStatusCode.NotFound
    End Function
End Class

Public Class MethodNotFoundException
    Inherits ApiException2

    Public Sub New(apiRequest As ApiRequest)
        ' The request path is appended after a colon, e.g. a call to /foo ends with ": /foo".
        MyBase.New($"{Language.Literals.MethodNotFound}: {apiRequest.Path}")
    End Sub

    Public Overrides Function StatusCode() As HttpStatusCode
        Return HttpStatusCode.NotFound
    End Function
End Class
