' Links an assistant and a thread id to the thread's message history.
Imports System.Text.Json.Serialization

<JsonNamingCamelCasePolicy>
Public Interface IChatThread

    Property AssistantGuid As String
    Property ThreadId As String
    Property History As List(Of ChatMessage)

End Interface
