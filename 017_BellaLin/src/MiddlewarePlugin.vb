' Turns every concrete PluginCommand subclass into ribbon and toolbar items for whatever the user
' is working on. The constructor finds these classes by reflection, creates one instance of each
' and sorts them by Position. Each Get*BarItems method wraps its target in a PluginCommandContext
' and asks every command for a bar item, dropping the commands that return Nothing for that
' context. PanelDoubleClick runs the first default command that is visible for the clicked row.
' The class also offers startup checks: a status check that shuts the application down on failure,
' and prompts for missing GitHub or Norteren credentials.
Imports DevExpress.Xpf.Bars
Imports ValmeZo
Imports DralaZa
Imports Sydadex.Sql
Imports DorsaVel.Paneles

Namespace BellaLin
Public Class MiddlewarePlugin
    Public Const DefaultCommandTag As String = "Default"

    Public ReadOnly Property RibbonCommands As IEnumerable(Of BarItem)
        Get
            ' Each read builds new bar items against an empty context, so only commands that are
            ' visible without a document, sheet or panel appear here.
            Return GetBarItems(New PluginCommandContext())
        End Get
    End Property

    Public Overridable ReadOnly Property RibbonGroupName As String = EntryAssembly.AssemblyProduct

    ReadOnly Property Commands As List(Of PluginCommand)

    Public Sub New()
        ' Every concrete subclass must have a parameterless constructor. Commands with equal
        ' Position keep the order in which they were found, because OrderBy is stable.
        Commands = GetType(PluginCommand).ConcreteTypes().Select(
            Function(t) New With {t, .cmd = CType(t.InvokeConstructor(), PluginCommand)}
            ).OrderBy(Function(c) c.cmd.Position).Select(Function(c) c.cmd).ToList()
    End Sub

    Public Overridable Function GetDocumentBarItems(dashboard As Dashboard) As IEnumerable(Of BarItem)
        Return GetBarItems(New PluginCommandContext(dashboard))
    End Function

    Public Overridable Function GetReportBarItems(report As Report) As IEnumerable(Of BarItem)
        Return GetBarItems(New PluginCommandContext(report))
    End Function

    Public Overridable Function GetSheetBarItems(sheet As Sheet) As IEnumerable(Of BarItem)
        Return GetBarItems(New PluginCommandContext(sheet))
    End Function

    Public Overridable Function GetPanelBarItems(panel As DataPanel) As IEnumerable(Of BarItem)
        Return GetBarItems(New PluginCommandContext(panel))
    End Function

    ''' <summary>
    ''' Builds the same context as GetPanelBarItems with no double-clicked row, so row commands find
    ''' their row through the panel selection in SingleSelectedRow.
    ''' </summary>
    Public Overridable Function GetRowBarItems(panel As DataPanel) As IEnumerable(Of BarItem)
        Return GetBarItems(New PluginCommandContext(panel))
    End Function

    Private Function GetBarItems(context As PluginCommandContext) As IEnumerable(Of BarItem)
        ' The query is lazy, so BarItem runs each time the result is enumerated and creates new
        ' items on every pass.
        Dim list = Commands.Select(Function(cmd) New With {cmd, .bi = cmd.BarItem(context)}).Where(Function(c) c.bi IsNot Nothing)
        Return list.Select(Function(c) c.bi)
    End Function

    Sub PanelDoubleClick(panel As DataPanel, row As DataRow)
        Dim context = New PluginCommandContext(panel, row)
        ' With several visible default commands, the one with the lowest Position wins; if none is
        ' visible, the double-click does nothing.
        Dim defaultCmd = Commands.FirstOrDefault(Function(cmd) cmd.IsDefault AndAlso cmd.IsVisible(context))
        If defaultCmd IsNot Nothing Then defaultCmd.Command.Execute(context)
    End Sub

    ''' <summary>
    ''' Returns False after showing the error and requesting application shutdown, so callers can
    ''' stop their startup work.
    ''' </summary>
    Function TryCheckStatus() As Boolean
        Try
            CheckStatus()
            Return True
        Catch ex As Exception
            UserInteraction.Box(ex)
            Wpf.SydadexApplication.Current.Shutdown()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Empty by default, so TryCheckStatus returns True unless a subclass override throws.
    ''' </summary>
    Protected Overridable Sub CheckStatus()

    End Sub

    Sub VerifyGithubToken()
        If Not Config.Common.GitHubToken.IsValid() Then
            PanelAuthenticate.ShowDialogGitHub(ValmeZo.Language.Literals.CouldNotConnectToGitHub,
                                               ValmeZo.Language.Literals.GitHubIsACollaborativeDevelopmentPlatformThatHostsAndManagesSourceCodeAndDocumentsUsingGitVersionControl)
        End If
    End Sub
    Sub VerifyNorterenToken()
        If WebToken.ReadToken() Is Nothing Then
            PanelAuthenticate.ShowDialogNorteren(ValmeZo.Language.Literals.CouldNotConnectToNorteren,
                                                 ValmeZo.Language.Literals.NorterenIsCronoProjectManagerItAllowsIncidentManagementFacilitatesTheMonitoringOfLoadsAndServesAsRepositoryForDocumentsAndCatalogs)
        End If
    End Sub
End Class
End Namespace
