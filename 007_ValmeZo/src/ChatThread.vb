' Holds one conversation: the owning assistant's Guid, a generated thread id, an optional system
' message kept outside History, and the ordered user and assistant messages. Every addition goes
' through the private AddMessage, which appends to History, so messages keep the order in which
' the calls are made.
Imports Sydadex.Sql

<JsonNamingCamelCasePolicy> Public Class ChatThread
    Implements IChatThread
    Public Property AssistantGuid As String Implements IChatThread.AssistantGuid
    Public Property ThreadId As String = Maths.NewGuid Implements IChatThread.ThreadId
    Public Property SystemMessage As ChatMessage
    Public Property History As New List(Of ChatMessage) Implements IChatThread.History
    Public Sub AddUserMessage(message As String)
        Dim content As ChatContent = ChatContent.TextContent(message)
        AddUserMessage(content)
    End Sub
    Public Sub AddUserMessage(content As ChatContent)
        ' A single content piece is wrapped in a one-element array.
        Me.AddMessage(ChatAuthor.User, {content})
    End Sub
    Public Sub AddAssistantMessage(msg As ChatMessage)
        ' The assistant message is stored as given; its Author is not set or checked here.
        Me.AddMessage(msg)
    End Sub
    Private Sub AddMessage(author As ChatAuthor, content As IEnumerable(Of ChatContent))
        Dim msg As New ChatMessage With {
            .Author = author,
            .Content = content
        }
        Me.AddMessage(msg)
    End Sub
    Private Sub AddMessage(msg As ChatMessage)
        History.Add(msg)
    End Sub
End Class
