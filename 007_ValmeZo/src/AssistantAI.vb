' Sends a user prompt to an assistant conversation thread and turns the assistant's reply into a
' list of chat messages. The reply text is split into messages. Text messages pass through
' unchanged. Code messages are run as a single SELECT against Catalog and replaced by a markdown
' table, or by error text if that fails. The headers built in the constructor are sent with every
' request made through the base class.
Imports Sydadex.Sql

Public Class AssistantAI
    Inherits RestAI
    Private Const ApiKey = "YOUR_API_KEY"
    Private Const projectId = "YOUR_PROJECT_ID"
    Private Const AssistantId = "YOUR_ASSISTANT_ID"

    Public Property Catalog As ICommonCatalog
    Private _Id As String

    Public ReadOnly Property Id As String
        Get
            Return _Id
        End Get
    End Property

    Public Sub New()
        Me.New(ApiKey, AssistantId, projectId)
    End Sub
    ''' <summary>
    ''' Stores the assistant id used later by GetResponse and builds the bearer authorization,
    ''' project and beta headers that every inherited HTTP call sends.
    ''' </summary>
    Private Sub New(apiKey As String, assistantId As String, projectId As String)
        MyBase.New()
        Me._Id = assistantId
        Me.Headers = New Dictionary(Of String, String) From {{"openai-beta", "assistants=v2"},
                                                         {"openai-project", projectId},
                                                         {"authorization", $"Bearer {apiKey}"}}
    End Sub
    Public Function ProcessResponse(content As String) As IEnumerable(Of ChatMessage)
        ' Each parsed message becomes zero or one result, so SelectMany flattens the results and
        ' drops message types that are neither text nor code.
        Return content.ToChatMessages.SelectMany(Function(msg) ProcessMessage(msg))
    End Function

    Private Function ProcessCode(message As ChatMessage) As ChatMessage
        ' Every failure is returned as an ErrorText message instead of being thrown, so one bad
        ' statement does not abort the rest of the reply. Failures include a missing Catalog, a
        ' statement that does not parse as a single select, and an error while running the query.
        Try
            NotExpectedException.AssertIsNotNull(Catalog, "No se ha informado el catálogo.")
            NotExpectedException.AssertIsNotNull(Catalog.ParseSingleSelect(message.Content), "Sentencia inválida.")
            Dim table = Catalog.ExecuteQuery(message.Content, Nothing)
            Return New ChatMessage(table.MarkdownTable, ChatMessageType.Text)
        Catch ex As Exception
            Return New ChatMessage(ex.Message, ChatMessageType.ErrorText)
        End Try
    End Function
    Public Async Function GetResponse(threadId As String, prompt As String) As Task(Of IEnumerable(Of ChatMessage))
        Dim content As String
        Dim thread As ThreadAI
        thread = New ThreadAI(threadId, Me)
        ' The prompt must be added before the run starts so that the run sees it, which is why the
        ' add is waited on first.
        thread.AddMessageAsync(prompt).Wait()
        content = Await thread.RunAsync(Me.Id)
        Return ProcessResponse(content)
    End Function
    Public Async Function CreateThread() As Task(Of ThreadAI)
        Dim response As CreateThreadResponse
        ' The content is Nothing, so the thread is created with a POST that has no request body.
        response = Await HttpPost(Of Object, CreateThreadResponse)("threads", Nothing, "Problema al crear conversación.")
        Return New ThreadAI(response.id, Me)
    End Function
    Private Iterator Function ProcessMessage(message As ChatMessage) As IEnumerable(Of ChatMessage)
        If message.Type = ChatMessageType.Text Then
            Yield message
        ElseIf message.Type = ChatMessageType.Code Then
            Yield ProcessCode(message)
        End If
    End Function
End Class
