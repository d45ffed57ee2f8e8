' Configures one chat assistant (AI provider, API key, catalog and skill prompt) and runs
' conversation turns with it. CreateThread starts a thread whose system message joins the
' downloaded default instructions with the skill template, after the template's catalog
' placeholder is replaced by the catalog's AI JSON. SendUserMessage appends the user content, asks
' the provider client for a reply, passes each reply content through Execute against the catalog,
' and appends the result. The catalog and client are cached in private fields after first use, so
' later changes to Provider or ApiKey do not rebuild the client.
Imports System.Text
Imports Sydadex.Sql

Public Class ChatAssistant
    Implements IChatAssistant, ChatAssistantInfo
    ''' <summary>
    ''' The environment variable wins whenever it is set; the fallback URL is used only when it is
    ''' absent (Nothing).
    ''' </summary>
    Public Shared ReadOnly DefaultInstruciontsUrl As String = If(Environment.GetEnvironmentVariable("AI_INSTRUCTIONS_URL"), "https://instructions.example/crono-api-default-instructions.md")
    Public Const CatalogKeyword As String = "[CATALOG]"
    ''' <summary>
    ''' Each new instance gets its own generated identifier when it is constructed.
    ''' </summary>
    Public Property Guid As String = Maths.CreateGuid(10) Implements BaseGuid.Guid
    Public Property Provider As AiProvider
    Public Property ApiKey As String Implements IChatAssistant.ApiKey
    Public Property CatalogLocation As String Implements IChatAssistant.CatalogLocation
    Public Property Skill As String Implements IChatAssistant.Skill
    Public Property IsEnabled As Boolean = True Implements IChatAssistant.IsEnabled
    Public Property Name As String Implements ChatAssistantInfo.Name
    Public Property Description As String Implements ChatAssistantInfo.Description
    Private _Catalog As ICommonCatalog
    Public Property Catalog As ICommonCatalog
        Get
            If _Catalog Is Nothing Then
                ' Loaded from the file at CatalogLocation on first read; if CatalogLocation is
                ' Nothing the field stays Nothing and the load is retried on every read.
                _Catalog = CatalogLocation?.ToFileLocation.SydadexDeserialize(Of ICommonCatalog)
            End If
            Return _Catalog
        End Get
        Set(value As ICommonCatalog)
            _Catalog = value
        End Set
    End Property
    Public Function CreateThread() As ChatThread Implements ChatAssistantInfo.CreateThread
        Dim result As New ChatThread With {
            .AssistantGuid = Guid
        }
        ' Without a catalog, the thread gets no system message at all.
        If Catalog IsNot Nothing Then
            Dim template As String = SkillTemplate
            Dim instructions As New StringBuilder
            ' A custom Skill must contain the placeholder; the default template always does,
            ' because it ends with the placeholder line.
            If Not template.Contains(CatalogKeyword) Then
                Throw New CronoException(String.Format(Language.Literals.TheInitialPromptMustContainTheWildcardParameter, CatalogKeyword))
            End If
            instructions.AppendLine(InsertCatalogOnSkill(template, Catalog))
            ' Default instructions come first, then the catalog skill; SkipNulls drops either part
            ' if it is missing.
            Dim items As IEnumerable(Of String) = {DefaultInstructions, instructions.ToString}.SkipNulls
            Dim content As IEnumerable(Of ChatContent) = items.Select(Function(i) ChatContent.TextContent(i))
            result.SystemMessage = New ChatMessage With {
                .Author = ChatAuthor.System,
                .Content = content
            }
        End If
        Return result
    End Function
#Region "Client"
    Private _Client As ChatClient
    Public ReadOnly Property Client As ChatClient
        Get
            If _Client Is Nothing Then
                ' Only OpenAI and Anthropic are supported; any other provider throws on the first
                ' access to Client.
                If Provider = AiProvider.OpenAI Then
                    _Client = New OpenAiClient(ApiKey)
                ElseIf Provider = AiProvider.Anthropic Then
                    _Client = New AnthropicClient(ApiKey)
                Else
                    Throw New NotImplementedException
                End If
            End If
            Return _Client
        End Get
    End Property
#End Region
#Region "Instrucciones"
    Public ReadOnly Property DefaultInstructions As String
        Get
            ' Not cached, so every CreateThread call with a catalog downloads the instructions
            ' again.
            Return $"{DefaultInstruciontsUrl}".ToUri.DownloadString(CType(Nothing, HttpClientOptions))
        End Get
    End Property
    Private ReadOnly Property SkillTemplate As String
        Get
            ' A Skill made only of whitespace counts as empty and falls back to the default
            ' template.
            Return If(Skill.TrimAllWhitespace.IsNullOrEmpty, DefaultSkillTemplate, Skill)
        End Get
    End Property
    Private ReadOnly Property DefaultSkillTemplate As String
        Get
            If Catalog Is Nothing Then
                Return Nothing
            Else
                Return CreateDefaultSkillTemplate(Catalog)
            End If
        End Get
    End Property
    ''' <summary>
    ''' Builds an introductory sentence, optionally followed by the quoted catalog name, then a
    ''' blank line, then the placeholder on its own line.
    ''' </summary>
    Public Shared Function CreateDefaultSkillTemplate(cat As ICommonCatalog) As String
        Dim result As New StringBuilder
        result.Append("A continuación el usuario te hará preguntas sobre el catálogo")
        If cat IsNot Nothing Then
            result.Append($" {cat.Name.EntrecomillaSimple}")
        End If
        result.AppendLine(". Te comparto la estructura:")
        result.AppendLine()
        result.AppendLine(CatalogKeyword)
        Return result.ToString
    End Function
    Public Shared Function InsertCatalogOnSkill(skill As String, cat As ICommonCatalog)
        Dim catalogText As String = cat.Cast(Of IAICatalog).ToJsonForAI
        ' Every occurrence of the placeholder is replaced by the same catalog JSON text.
        Return skill.Replace(CatalogKeyword, catalogText).TrimAllWhitespace.AddCrLf
    End Function
#End Region
#Region "Messages By User"
    Public Async Function SendUserMessage(thread As ChatThread, msg As String) As Task
        Dim content As ChatContent = ChatContent.TextContent(msg)
        ' Passes no user, so nothing from a user is available when query contents execute.
        Await SendUserMessage(thread, content, Nothing)
    End Function
    Public Async Function SendUserMessage(thread As ChatThread, msgContent As ChatContent, dwhUser As DwhUser) As Task
        ' The user message is added before the request so the client sees it as part of the
        ' thread.
        thread.AddUserMessage(msgContent)
        Dim message As ChatMessage = Await Me.Client.GetResponseAsync(thread)
        ' Select is lazy, so Execute runs when Content is enumerated, not on this line.
        message.Content = message.Content.Select(Function(c) c.Execute(Catalog, dwhUser))
        thread.AddAssistantMessage(message)
    End Function
#End Region
End Class
