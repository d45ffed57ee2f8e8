' A modal dialog for editing a chat assistant's settings. The shared ShowDialog builds the panel
' and binds the given assistant through EstablecerViewModel, and the ModelProperty-tagged
' properties hold the values being edited. ReadCatalog turns CatalogLocation into a catalog using
' the project's location, and both ViewFullSkill and Test depend on it. GuardarCambios checks the
' API key and the [CATALOG] keyword before the base save. Test sends a greeting to a new
' ChatAssistant built from the current, unsaved values and shows its reply.
Imports System.Windows
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports DorsaVel

Namespace Sydadex.Etl.View
Partial Public Class PanelApiAssistant

    Public Property SelectedView As PanelApiAssistantViews
    <ModelProperty>
    Public Property Name As String
    <ModelProperty>
    Public Property Description As String
    <ModelProperty>
    Public Property Provider As Common.AiProvider
    <ModelProperty>
    Public Property ApiKey As String
    <ModelProperty>
    Public Property CatalogLocation As String
    <ModelProperty>
    Public Property Skill As String
    <ModelProperty>
    Public Property IsEnabled As Boolean
    ''' <summary>
    ''' Supplies ActualLocation, which CatalogLocation is resolved against in ReadCatalog.
    ''' </summary>
    Private ReadOnly Project As Proyecto

    Private Sub New(assistant As Common.IChatAssistant, p As Proyecto)
        MyBase.New(Literals.Assistant)
        InitializeComponent()
        Project = p
        MyBase.StartSize = New Size(750, 350)
        MyBase.AcceptIconVisible = False
        MyBase.EstablecerViewModel(assistant, False)
    End Sub

    Public ReadOnly Property TestCommand As New Comando(AddressOf Test)
    Public ReadOnly Property ViewFullSkillCommand As New Comando(AddressOf ViewFullSkill)

    Private Sub ViewFullSkill()
        Dim cat = ReadCatalog()
        ' With no catalog the skill text is shown unchanged; otherwise InsertCatalogOnSkill merges
        ' the catalog into it.
        Dim skillText = If(cat Is Nothing, Skill, Common.ChatAssistant.InsertCatalogOnSkill(Skill, cat))
        Paneles.PanelTexto.Show(skillText, True)
    End Sub

    Private Function ReadCatalog() As Common.ICommonCatalog
        ' A null or empty location means no catalog, so callers fall back to the plain skill.
        If CatalogLocation.IsNullOrEmpty Then
            Return Nothing
        End If
        Dim location = CatalogLocation.PathToFileLocation(Project.ActualLocation).ToCatalogDefinition
        Dim catalog = location.SydadexDeserializeCatalog
        Return catalog
    End Function

    Public Overrides Function GuardarCambios() As Boolean
        If ApiKey.IsNullOrEmpty Then
            UserInteraction.Box(String.Format(Literals.ItIsNeededToSpecifyAValueForParameterBetweenQuotes, "API key"))
            Return False
        End If

        ' An empty skill is accepted. A non-empty one must contain the exact text [CATALOG]: "Use
        ' [CATALOG]" passes, while "Be brief" is rejected.
        If Not Skill.IsNullOrEmpty AndAlso Not Skill.Contains("[CATALOG]") Then
            UserInteraction.Box(String.Format(Literals.TheKeywordParameterBetweenQuotesMustBeUsedSomewhereWithinTheSkill, "[CATALOG]"))
            Return False
        End If

        Return MyBase.GuardarCambios()
    End Function

    Overloads Shared Function ShowDialog(assistant As Common.IChatAssistant, project As Proyecto)
        Return New PanelApiAssistant(assistant, project).ShowDialog
    End Function

    ''' <summary>
    ''' Async Sub cannot hand exceptions to its caller, so all failures are caught and shown inside.
    ''' </summary>
    Private Async Sub Test()
        ' Only the panel's current values are used, so settings can be tried before saving without
        ' touching the edited assistant.
        Dim assistant = New Common.ChatAssistant With {
            .Catalog = ReadCatalog(),
            .ApiKey = ApiKey,
            .Provider = Me.Provider,
            .Skill = Me.Skill
        }
        Try
            Dim thread = assistant.CreateThread
            Await assistant.SendUserMessage(thread, Literals.Hello)
            Dim msg As New Text.StringBuilder
            msg.AppendLine(Literals.ValidApiKey)
            msg.AppendLine
            ' The last entry in the thread history is taken as the assistant's answer to the
            ' greeting.
            msg.AppendLine(Literals.TheAssistantSaidColon & " " &  thread.History.Last.RawText)
            UserInteraction.Box(msg.ToString)
        Catch ex As Exception
            UserInteraction.Box(ex)
        End Try

    End Sub
End Class
End Namespace
