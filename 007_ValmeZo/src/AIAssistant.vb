' Talks to an assistant service through the AIRest base, sending project and bearer-key headers on
' its requests. GetResponse adds a prompt to a thread, runs it with the assistant Id and can turn
' the raw reply into AIMessage items. In that reply, text passes through unchanged. Code is parsed
' as a Sydadex SQL statement and rendered as HTML plus script against Catalog. PostCatalog seeds a
' thread with InitialPrompt, so Catalog (and optionally Skill) must be set first.
Imports Sydadex.Sql
Imports ValmeZo.Language
Imports System.Text
Imports Sydadex
Imports System.Runtime.CompilerServices
Imports System.Threading.Tasks

Public Class AIAssistant
    Inherits AIRest

    Private Const ApiKey As String = "YOUR_OPENAI_API_KEY" 'api key of the Sydadex SQL IA project
    Private Const projectId As String = "YOUR_OPENAI_PROJECT_ID"
    Private Const AssistantId As String = "YOUR_OPENAI_ASSISTANT_ID" 'id del assistant per la composició de sentències

    Public Property Catalog As ICommonCatalog
    Public Property Skill As String

    Public ReadOnly Property Id As String

    Public Sub New()
        Me.New(ApiKey, AssistantId, projectId)
    End Sub

    Public Sub New(assistantId As String, projectId As String)
        Me.New(ApiKey, assistantId, projectId)
    End Sub

    ''' <summary>
    ''' Every public constructor ends here. The headers select the assistants v2 API, the project
    ''' and bearer authentication.
    ''' </summary>
    Private Sub New(apiKey As String, assistantId As String, projectId As String)
        MyBase.New

        Me.Id = assistantId

        Me.Headers = New Dictionary(Of String, String) From {
            {"openai-beta", "assistants=v2"},
            {"openai-project", projectId},
            {"authorization", $"Bearer {apiKey}".NoTranslate}
        }
    End Sub

    Public Function ProcessResponse(content As String) As IEnumerable(Of AIMessage)

        ' SelectMany is lazy, so ProcessCode runs, and reads Catalog, only when the caller
        ' enumerates the result, not when this returns.
        Return content.ToAIMessages _
            .SelectMany(Function(msg) Me.ProcessMessage(msg))

    End Function

    Private Function ProcessCode(message As AIMessage) As AIMessage

        Try

            ' A missing catalog or an unparsable statement throws here, but the Catch below turns
            ' it into an ErrorText message instead of failing the whole response.
            NotExpectedException.AssertIsNotNull(Me.Catalog, Literals.TheCatalogToUseHasNotBeenSpecified)

            Dim code = message.Content
            Dim html = code _
                .ToStatement() _
                .ToDisplay
            NotExpectedException.AssertIsNotNull(html, Literals.InvalidSentence)

            ' The catalog is attached before GetScript and GetContent are called.
            html.Catalog = Me.Catalog
            html.GetScript()

            Return New AIMessage With {
                .Type = AIMessageType.Html,
                .Content = html.GetContent?.ToString,
                .Script = html.GetScript
            }

        Catch ex As Exception

            Return New AIMessage(ex.Message, AIMessageType.ErrorText)

        End Try

    End Function

    Public ReadOnly Property InitialPrompt As String
        Get
            Const WILDCARD As String = "[CATALOG]"
            Const SUFFIX As String = "Recuerda estas instrucciones durante toda la conversación. Ahora responde ""OK""."

            Dim json = Me.Catalog?.Cast(Of IAICatalog).ToJsonForAI

            Dim result As New StringBuilder

            ' Four cases. With no catalog, only a greeting is sent. With no Skill, a default
            ' prompt embeds the catalog JSON. A Skill without [CATALOG] throws. Otherwise the
            ' wildcard is replaced by the JSON.
            If Me.Catalog Is Nothing Then
                result.AppendLine("HOLA".OnlyBase62Chars)
            ElseIf Me.Skill Is Nothing Then
                result.AppendLine($"Conoces el lenguaje Sydadex SQL. A continuación el usuario te hará pregunta sobre el catálogo {Me.Catalog.Name.EntrecomillaSimple}. Te comparto la estructura:".NoTranslate)
                result.AppendLine(json.AddCrLf)
                result.AppendLine(SUFFIX)
            ElseIf Not Me.Skill.Contains(WILDCARD) Then
                Throw New SydadexException($"The initial prompt must contain the wildcard parameter {WILDCARD}")
            Else
                result.AppendLine(Me.Skill.Replace(WILDCARD, json).TrimAllWhitespace.AddCrLf)
                result.AppendLine(SUFFIX)
            End If

            Return result.ToString

        End Get
    End Property

    Public Async Function GetResponse(request As PromptRequest) As Task(Of RunResponse)

        Dim thread As New AIThread(request.ThreadId, Me)

        ' The prompt must be in the thread before the run starts, so this blocks until the add
        ' finishes.
        thread.AddMessageAsync(request.Prompt).Wait()

        Dim result = Await thread.RunAsync(Me.Id).PreventDeadLocks

        ' When ProcessResponse is False, ChatMessages is not assigned and the caller gets only the
        ' raw run data.
        If request.ProcessResponse Then
            result.ChatMessages = Me.ProcessResponse(result.RawMessage)
        End If

        Return result

    End Function

    Public Async Function CreateThread() As Task(Of AIThread)

        ' The thread is created with no request body; the literal describes the failure.
        Dim resp = Await Me.HttpPost(Of Object, CreateThreadResponse)("threads", Nothing, Literals.ProblemCreatingConversation).PreventDeadLocks

        Return New AIThread(resp.Id, Me)

    End Function

    Private Iterator Function ProcessMessage(message As AIMessage) As IEnumerable(Of AIMessage)

        ' Select Case True takes the first true case. Types other than Text and Code yield
        ' nothing, so they drop out of ProcessResponse.
        Select Case True
            Case message.Type = AIMessageType.Text
                Yield message
            Case message.Type = AIMessageType.Code
                Yield Me.ProcessCode(message)
            Case Else
            'No es necessari res
        End Select

    End Function

    Public Async Function PostCatalog(threadId As String) As Task
        ' When Catalog is Nothing this sends nothing, so the greeting branch of InitialPrompt is
        ' never posted from here.
        If Me.Catalog IsNot Nothing Then
            Dim req As New PromptRequest With {
                    .ThreadId = threadId,
                    .Prompt = Me.InitialPrompt,
                    .ProcessResponse = False
                }
            Await Me.GetResponse(req).PreventDeadLocks
        End If
    End Function

End Class
