''' <summary>
''' NewResponse returns only a thread id. PromptResponse carries messages, model, assistant, thread
''' and run ids, token total, duration and raw text.
''' </summary>
Public Class NewResponse
    Public Property ThreadId As String
End Class

Public Class PromptResponse
    Public Property Messages As IEnumerable(Of AIMessage)
    Public Property Model As String
    Public Property AssistantId As String
    Public Property ThreadId As String
    Public Property RunId As String
    Public Property TotalTokens As Integer
    Public Property Duration As Integer
    Public Property Raw As String
End Class
