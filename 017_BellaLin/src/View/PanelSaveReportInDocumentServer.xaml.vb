' Runs a "save as" dialog that writes a dashboard into a chosen document server. The available
' servers come from the configuration through a filtered view, which is rebuilt whenever that list
' changes. Picking a report or folder fills FileName and FilePath, and FullSelectedPath combines
' them. GuardarCambios validates the name and asks before overwriting a different document.
' Sydadex servers get a freshly built report definition chain and then a refresh. Other servers
' receive a plain file save at FileLocation.
Imports System.Collections.Generic
Imports System.Linq
Imports ValmeZo
Imports DorsaVel
Imports Sydadex.Sql
Imports DorsaVel.Paneles
Imports System.Text

Namespace BellaLin.View
Partial Public Class PanelSaveReportInDocumentServer
    Inherits PanelBase

    Private _SelectedReportDefinition As ReportDefinition
    ''' <summary>
    ''' Server whose report tree contains the dashboard's current definition. It is Nothing when no
    ''' available server holds it.
    ''' </summary>
    Private ReadOnly OriginalServer As DocumentServer
    Private ReadOnly Dashboard As Dashboard

    ''' <summary>
    ''' Save as of a dashboard into a document server: the servers that take it, the one whose report
    ''' tree holds the dashboard selected first, and the dashboard's place in it.
    ''' </summary>
    Public Sub New(dashboard As Dashboard)
        MyBase.New(Common.Language.Literals.SaveAs)
        Me.Dashboard = dashboard
        InitializeComponent()
        ' Must run first because it fills AvailableServers. SelectedServer is still Nothing here,
        ' so no reselection happens.
        UpdateServers()
        ' Climbs the Parent chain to the root node. A dashboard with no definition leaves root as
        ' Nothing.
        Dim root As ServerFileDefinition = dashboard.ReportDefinition
        Do While root?.Parent IsNot Nothing
            root = root.Parent
        Loop
        ' Matches by reference against each server's Reports tree, so only the exact tree instance
        ' counts.
        OriginalServer = AvailableServers.FirstOrDefault(Function(s) root IsNot Nothing AndAlso s.Reports Is root)
        ' Falls back to the first listed server, or Nothing when the list is empty.
        SelectedServer = If(OriginalServer, AvailableServers.FirstOrDefault())
        ' Going through the property setter also fills FileName and FilePath from the existing
        ' definition.
        If OriginalServer IsNot Nothing Then SelectedReportDefinition = dashboard.ReportDefinition
        ' The handler is kept in a local so the same delegate can be detached on Unloaded.
        ' Otherwise the configuration event would keep referencing this panel.
        Dim serversChanged As EventHandler = Sub(s, e) OnAvailableDocumentServerChanged()
        AddHandler Config.AvailableDocumentServersChanged, serversChanged
        AddHandler Unloaded, Sub() RemoveHandler Config.AvailableDocumentServersChanged, serversChanged
        EstablecerViewModel(Me, False)
    End Sub

    Public Property SelectedServer As DocumentServer

    Public Property SelectedReportDefinition As ReportDefinition
        Get
            Return _SelectedReportDefinition
        End Get
        Set(value As ReportDefinition)
            _SelectedReportDefinition = value
            If value IsNot Nothing Then
                ' A file selection sets FileName from the file and takes the path from its parent
                ' folder. A folder selection keeps the typed FileName and uses the folder's own
                ' path.
                Dim reportDefinition As ReportDefinition = value
                If Not value.IsDirectory Then
                    FileName = CType(value, ServerFileDefinition).FileName
                    reportDefinition = CType(value.Parent, ReportDefinition)
                End If
                ' The null-conditional yields Nothing when a file has no parent.
                FilePath = CType(reportDefinition, ServerFileDefinition)?.FullPath
            Else
                ' Clearing the selection clears only the path; FileName is kept.
                FilePath = Nothing
            End If
        End Set
    End Property

    Public Property AvailableServers As IEnumerable(Of DocumentServer)

    Public Property FileName As String

    Public Property FilePath As String

    Public Function FullSelectedPath() As String
        ' For example, FileName "Sales" with FilePath "Q1/Reports" gives "Q1/Reports/Sales" plus
        ' the default rep extension. With an empty FilePath the result is just the file name.
        Dim fullFileName As String = If(Me.FileName.MatchWildCards(FileExtensions.rep.Patterns), Me.FileName, Me.FileName & FileExtensions.rep.DefaultExtension)
        Dim pathInServerStructure As String = If(FilePath.IsNullOrEmpty, fullFileName, $"{FilePath}/{fullFileName}")
        Return pathInServerStructure
    End Function

    Shadows Function DirectoryLocation() As IDirectoryLocation
        ' Requires SelectedServer to be set.
        Return SelectedServer.DirectoryLocation.CombineDirectory(FilePath)
    End Function

    Shadows Function FileLocation() As FileLocation
        ' Uses FileName exactly as it is. GuardarCambios appends the extension before calling
        ' this.
        Return Me.DirectoryLocation.Combine(Me.FileName)
    End Function


    Private Sub UpdateServers()
        ' The prior selection is matched by Name against the rebuilt view. If no server of that
        ' name remains, the selection becomes Nothing.
        Dim originalDocumentServer As DocumentServer = Me.SelectedServer
        AvailableServers = New GenericCollectionView(Of DocumentServer)(Config.AvailableDocumentServers)
        ' Servers that disallow file publication stay listed only if they are Sydadex servers with
        ' at least one writable report.
        DirectCast(AvailableServers, GenericCollectionView(Of DocumentServer)).Filter = Function(sr As DocumentServer)
                                                                                           If sr.AllowFilePublication = False Then
                                                                                               ' Nos podemos guardar el documento en la que teóricamente esta? La consideramos como no disponible.
                                                                                               Return sr.IsSydadexServer AndAlso sr.Reports.AllItems.Any(Function(rep As ReportDefinition) rep.IsReadOnly = False)
                                                                                           End If
                                                                                           ' Servers that allow file publication are always
                                                                                           ' listed.
                                                                                           Return True
                                                                                       End Function
        If originalDocumentServer IsNot Nothing Then
            Me.SelectedServer = AvailableServers.FirstOrDefault(Function(s) s.Name = originalDocumentServer?.Name)
        End If
    End Sub

    Private Sub OnAvailableDocumentServerChanged()
        UpdateServers()
        Me.NotifySomePropertiesMightHaveChanged
    End Sub

    Private Function NewReportDefinitionForServer() As ReportDefinition
        ' For example, "Q1/Reports/Sales.rep" yields three levels; empty segments are skipped
        ' below.
        Dim subLevels As IEnumerable(Of String) = FullSelectedPath().EmptyIfNull.ReplaceWindowsSlashesForWebSlashes.Split("/").SkipNulls
        Dim reportDefinitionTree As ReportDefinition = Nothing
        For Each subLevel As String In subLevels
            If Not subLevel.IsNullOrEmpty Then
                Dim newLevel = New ReportDefinition With {.Name = subLevel}
                ' Builds a single branch in which each level becomes the only item of the previous
                ' one. The variable ends on the deepest node, which is the file.
                If reportDefinitionTree IsNot Nothing Then
                    reportDefinitionTree.Items = {newLevel}
                End If
                reportDefinitionTree = newLevel
            End If
        Next
        ' The leaf's name doubles as its file name, and its SaveUrl comes from the selected
        ' Sydadex server.
        reportDefinitionTree.FileName = reportDefinitionTree.Name
        reportDefinitionTree.SaveUrl = SelectedServer.GetSydadexServer.SaveReportUrl
        Return reportDefinitionTree
    End Function

    Public Overrides Function GuardarCambios() As Boolean
        If Me.FileName.IsNullOrEmpty Then
            Call UserInteraction.Box(Common.Language.Literals.YouMustSpecifyFileName)
            Return False
        ElseIf Not Me.FileName.MatchWildCards(FileExtensions.rep.Patterns) Then
            ' The extension is appended in place, so later FullSelectedPath and FileLocation calls
            ' include it.
            Me.FileName &= FileExtensions.rep.DefaultExtension
        End If
        Dim existsSameServerFilename As Boolean = False
        If SelectedServer.IsSydadexServer Then
            ' A path clash counts only when the existing entry is a different document than this
            ' dashboard's own (by Localizator). Re-saving over itself therefore asks nothing.
            Dim sameReportDefinition As IReportDefinition = SelectedServer.Reports?.AllReports.FirstOrDefault(Function(rep As ReportDefinition) rep.FullPath.EsEquivalente(FullSelectedPath))
            existsSameServerFilename = If(sameReportDefinition IsNot Nothing,
                                          Not sameReportDefinition.Localizator.EsEquivalente(Me.Dashboard?.ReportDefinition?.Localizator),
                                          False)
        Else
            ' Non-Sydadex servers are checked by whether the file exists at the location.
            Dim location As FileLocation = Me.FileLocation
            existsSameServerFilename = If(location.Exists,
                                          Not location.Localizator.EsEquivalente(Dashboard?.ReportDefinition?.Localizator),
                                          False)
        End If
        ' Declining the replace question aborts the save.
        If existsSameServerFilename AndAlso
            Not UserInteraction.WarningQuestion(String.Format(Common.Language.Literals.ParameterAlreadyExistsAskWantReplaceIt, Me.FullSelectedPath)) Then
            Return False
        End If
        If SelectedServer.IsSydadexServer Then
            Dim newDashboardReportDefinition As ReportDefinition = Me.NewReportDefinitionForServer
            ' When the dashboard has no definition, samePath is Nothing and the condition below
            ' evaluates as False.
            Dim samePath As Boolean? = Dashboard.ReportDefinition?.FullPath.EsEquivalente(newDashboardReportDefinition.FullPath)
            Dim sameServer As Boolean = Me.OriginalServer Is Me.SelectedServer
            ' Si realmente quiere hacer un Save As o un Save distinto, le preguntamos si quiere reemplazar la correspondencia con la plantilla.
            If Not samePath AndAlso sameServer Then
                Dim sb = New StringBuilder
                sb.AppendLine(String.Format(Common.Language.Literals.AskWantToMoveTheDocumentToParameterBetweenQuotes, Me.FullSelectedPath).EmptyLine(1))
                sb.AppendLine(Common.Language.Literals.OtherwiseACopyOfTheDocumentWillBeCreated)
                Select Case UserInteraction.PreguntaCancelable(sb.ToString)
                    Case QuestionResult.Cancel
                        Return False
                    Case QuestionResult.Yes
                        Me.Dashboard.OnBeforeSaveAs()
                End Select
            End If
            ' Assigned before Save so the save targets the new path and URL.
            Me.Dashboard.ReportDefinition = newDashboardReportDefinition
            If Dashboard.Save Then
                ' After a successful save the server items are refreshed. The dashboard is then
                ' re-pointed at the server entry with its Guid, which is Nothing if none is found.
                SelectedServer.RefreshServerItemsAndSave(DocumentServerItemKind.Report)
                Me.Dashboard.ReportDefinition = SelectedServer.Reports.AllReports.FirstOrDefault(Function(rep) rep.Guid = Me.Dashboard.Guid)
                Return True
            Else
                Return False
            End If
        Else
            ' Plain servers save straight to the file location without refreshing server items.
            Return Dashboard.SaveAs(Me.FileLocation)
        End If
    End Function

    Shared Function SaveDashboardInDocumentServer(dashboard As Dashboard) As Boolean
        ' Static entry point that opens the dialog for the given dashboard and returns the result
        ' of MostrarVentana.
        Return VentanaBase.MostrarVentana(New PanelSaveReportInDocumentServer(dashboard))
    End Function

End Class
End Namespace
