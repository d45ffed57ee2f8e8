Imports DorsaVel
Imports DorsaVel.Paneles
Imports System.ComponentModel
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports System.Text
Namespace BellaLin.View
''' <summary>
''' Nodo base de reportes en cualquier nivel de profundidad.
''' </summary>
Public MustInherit Class NodeReportContainer
    Inherits NodeBaseForReports
    Implements INodeContainer(Of IReportBase)
    ''' <summary>
    ''' The model collection this node shows and edits. Children are read from it, and the three
    ''' model methods below forward their calls to it.
    ''' </summary>
    Protected ReportBaseContainer As IContainer(Of IReportBase)

    ''' <summary>
    ''' The three editing commands can run only while the dashboard is not read-only in the global
    ''' view model.
    ''' </summary>
    Public ReadOnly Property NewReportCommand As Comando = New Comando(Literals.NewReport, AddressOf NewReport, Function() Not GlobalViewModel.Singleton.IsReadOnly(Dashboard))
    Public ReadOnly Property NewFolderCommand As Comando = New Comando(Literals.NewFolder, AddressOf NewFolder, Function() Not GlobalViewModel.Singleton.IsReadOnly(Dashboard))
    Public ReadOnly Property ImportReportCommand As Comando = New Comando(Literals.ImportReport, Sub() ImportReport(), Function() Not GlobalViewModel.Singleton.IsReadOnly(Dashboard))

    ''' <summary>
    ''' The show and hide predicates are complementary, so only one of the pair can execute at a
    ''' time. Each hides itself through BindVisibility when it cannot run.
    ''' </summary>
    Public ReadOnly Property ShowSheetsCommand As Comando = New Comando(Literals.ShowSheets, Sub() ChangeShowSheets(True), Function() Not Dashboard.ShowSheetsInReportExplorer) With {.BindVisibility = True}
    Public ReadOnly Property HideSheetsCommand As Comando = New Comando(Literals.HideSheets, Sub() ChangeShowSheets(False), Function() Dashboard.ShowSheetsInReportExplorer) With {.BindVisibility = True}

    Private Sub ChangeShowSheets(showSheets As Boolean)
        Dashboard.ShowSheetsInReportExplorer = showSheets
        ' Actualizar refreshes the node after the flag changes, so the explorer reflects the new
        ' sheet setting.
        Actualizar()
    End Sub

    Private Sub NewReport()
        Dim report = Dashboard.CreateReport
        Me.AddNewChild(report)
    End Sub
    Private Sub ImportReport()
        ' The dialog starts in the folder of the open definition file when its location is a
        ' FileInfoLocation. Otherwise the null-conditional chain leaves InitialDirectory as
        ' Nothing.
        Dim options As New OpenFileDialogOptions With {
            .Extensions = {FileExtensions.rep},
           .InitialDirectory = TryCast(Dashboard?.ReportDefinition?.Location, FileInfoLocation)?.File?.Directory
        }
        options.Title = Literals.SelectTheFileFromWhichWantImportTheReport
        Dim selectedFile = OpenFileDialog.SelectFile(options)
        If selectedFile IsNot Nothing Then
            If Not selectedFile.ExistsNow Then
                UserInteraction.BoxError(String.Format(Literals.TheFileParameterBetweenQuotesDoesNotExists, selectedFile))
                Exit Sub
            ElseIf selectedFile.ToFileLocation.Localizator = Dashboard?.ReportDefinition?.Localizator Then
                UserInteraction.BoxError(Literals.TheSelectedFileIsTheSameOneCurrentlyOpen)
                Exit Sub
            End If
            Dim importedDashboard As Dashboard = Nothing
            ' If deserialization throws, a message is shown and importedDashboard stays Nothing,
            ' so the null check below skips the rest.
            Try
                importedDashboard = selectedFile.SydadexDeserialize(Of Dashboard)()
            Catch ex As Exception
                UserInteraction.Box(Literals.AnErrorOccurredWhileReadingTheFile)
            End Try
            If importedDashboard IsNot Nothing Then
                ' Reports can only be imported between dashboards that share the same catalog
                ' GUID.
                If Not importedDashboard.CatalogGuid = Me.Dashboard.CatalogGuid Then
                    UserInteraction.BoxWarning(Literals.TheReportsDoNotUseTheSameCatalogs)
                    Exit Sub
                End If
                If importedDashboard.ActualReports.Count = 0 Then
                    UserInteraction.BoxWarning(Literals.TheSelectedFileDoesNotContainAnyReport)
                ElseIf importedDashboard.ActualReports.Count = 1 Then
                    importedDashboard.ActualReports.Single.Name = selectedFile.NameWithoutExtension
                    ImportReport(importedDashboard.ActualReports.Single)
                Else
                    ' The picker tree is a NodeDashboardReports over the imported dashboard with
                    ' no window content. ValidateReportToImport rejects folder selections.
                    Dim options1 = New PanelSeleccionNodoOptions(Of NodeReport)(New NodeDashboardReports(importedDashboard, Nothing)) With {
                                   .Title = Literals.SelectTheReportToImport,
                                   .SelectionValidator = AddressOf ValidateReportToImport
                               }
                    Dim reportNode = PanelSeleccionNodo.SelectSingleNode(Of NodeReport)(options1)
                    If reportNode IsNot Nothing Then ImportReport(reportNode.Item)
                End If
            End If
        End If
    End Sub
    Private Sub ImportReport(report As Report)
        ' The container's ImportReport result, not the argument, is what gets added to this node.
        ' NotifyNodeChanged then signals the change.
        report = ReportBaseContainer.ImportReport(report)
        MyBase.AddItem(report)
        NotifyNodeChanged()
    End Sub
    Private Function ValidateReportToImport(n As Nodo) As Boolean
        If TypeOf n IsNot NodeReport Then
            UserInteraction.BoxWarning(Literals.AReportMustBeSelected)
            Return False
        Else
            Return True
        End If
    End Function

    Private Sub NewFolder()
        Dim name = PanelCampoTexto.AskText(Literals.FolderNameColon, Literals.NewFolder, "")
        ' A cancelled or empty name creates nothing.
        If Not name.IsNullOrEmpty Then
            ' The new folder is tied to this node's dashboard so its commands check the same
            ' read-only state.
            Dim r As New ReportContainer With {.Name = name, .Dashboard = Me.Dashboard}
            Me.AddNewChild(r)
        End If
    End Sub

    Public Sub New(reportBaseContainer As IContainer(Of IReportBase), dashboard As Dashboard, wc As WindowContent)
        MyBase.New(dashboard, wc)
        Me.ReportBaseContainer = reportBaseContainer
        AutoExpandir = True
        ' Each child item is turned into a node by ChildSelector. The popup menu is built from
        ' Commands(), so overrides of Commands in subclasses change the menu.
        ConstructorNodos = AddressOf ChildSelector
        PopupItems = DXFunctions.CreateBarItems(Commands(), True)
    End Sub

    ''' <summary>
    ''' Reports become NodeReport and containers become NodeReportFolder, which makes the tree
    ''' recursive. Any other IReportBase type throws NotImplementedException.
    ''' </summary>
    Private Function ChildSelector(base As IReportBase) As Nodo
        If TypeOf base Is Report Then
            'si el item actual es un reporte, se crea un nodo reporte
            Return New NodeReport(base, Me.WindowContent)
        ElseIf TypeOf base Is IReportContainer Then
            Return New NodeReportFolder(base.Cast(Of IReportContainer), Dashboard, Me.WindowContent)
        Else
            Throw New NotImplementedException
        End If
    End Function

    ''' <summary>
    ''' These three methods change only the model collection, not the node's children.
    ''' </summary>
    Public Sub AddItemInModel(item As IReportBase) Implements INodeContainer(Of IReportBase).AddItemInModel
        ReportBaseContainer.AddItem(item)
    End Sub

    Public Sub InsertItemInModel(item As IReportBase, indexItem As IReportBase) Implements INodeContainer(Of IReportBase).InsertItemInModel
        ReportBaseContainer.InsertItem(item, indexItem)
    End Sub

    Public Sub RemoveItemFromModel(item As IReportBase) Implements INodeContainer(Of IReportBase).RemoveItemFromModel
        ReportBaseContainer.RemoveItem(item)
    End Sub

    Protected Overrides Sub OnPreviewDragEnter(e As System.Windows.DragEventArgs)
    End Sub

    Public Overridable Iterator Function Commands() As IEnumerable(Of Comando)
        Yield NewReportCommand
        Yield NewFolderCommand
        Yield ImportReportCommand
        Yield ShowSheetsCommand
        Yield HideSheetsCommand
    End Function
End Class
Public Class NodeDashboardReports
    Inherits NodeReportContainer

    Public Sub New(dashboard As Dashboard, wc As WindowContent)
        ' The dashboard itself serves as the root report container, so it is passed both as the
        ' container and as the dashboard.
        MyBase.New(dashboard, dashboard, wc)
        MostrarComoPadre = False
        ' The lambda ignores its argument and returns the captured dashboard's Reports.
        ObtenedorHijos = New Func(Of Object, IEnumerable(Of Object))(Function() dashboard.Reports)
    End Sub

    Public Overrides Function Commands() As IEnumerable(Of Comando)
        Dim comandos = MyBase.Commands
        ' Documentation commands are appended only when beta features are enabled.
        If GlobalApplicationViewModel.Singleton.ShowBetaFeatures Then
            comandos = comandos.Concat(Dashboard.DocumentationCommands(Function() Not GlobalViewModel.Singleton.IsReadOnly(Dashboard)))
        End If
        Return comandos
    End Function

    Public Overrides Function DeletePrompt(isGoingDeleteSelectedReport As Boolean) As String
        Throw New NotImplementedException
    End Function
End Class
Public Class NodeReportFolder
    Inherits NodeReportContainer
    Implements INodeReorganizable(Of IReportBase)

    ''' <summary>
    ''' Item returns the container given to the constructor.
    ''' </summary>
    Public Overloads ReadOnly Property Item As IReportBase Implements INodeReorganizable(Of IReportBase).Item
        Get
            Return MyBase.ReportBaseContainer
        End Get
    End Property

    Public Sub New(reportBase As IReportContainer, dashboard As Dashboard, wc As WindowContent)
        MyBase.New(reportBase, dashboard, wc)
        ' RefreshView can run before children are wired because Item only needs the container
        ' stored by the base constructor.
        RefreshView()
        ' The folder's children come from the captured container's Items.
        ObtenedorHijos = New Func(Of Object, IEnumerable(Of Object))(Function() reportBase.Items)
        ' Setting Focusable to False means the folder node itself is not focusable.
        Me.Focusable = False
    End Sub

    Public ReadOnly Property ShowPropertiesCommand As Comando
        Get
            ' SetIfNull creates the command on first access and reuses it afterwards.
            Return _ShowPropertiesCommand.SetIfNull(Function() New Comando(Literals.Properties, AddressOf ShowProperties, Function() Not GlobalViewModel.Singleton.IsReadOnly(Dashboard)))
        End Get
    End Property
    Private _ShowPropertiesCommand As Comando

    Private Sub RefreshView()
        ' A custom 16-pixel icon is used when set. Otherwise the closed folder image is used.
        If Item.Icon16 IsNot Nothing Then
            Icono = Item.Icon16.Value.ToImageSource()
        Else
            Icono = Recursos.BitmapImage("/Resources/img/16x16/folder_closed.png")
        End If
        Me.Texto = Item.Name
    End Sub
    Private Sub ShowProperties()
        ' The view is refreshed only when the properties panel returns True, so name and icon
        ' changes show up.
        If PanelReportContainerProperties.Show(Item) Then
            RefreshView()
        End If
    End Sub

    ''' <summary>
    ''' The prompt warns first when the active report lies inside the folder, then asks to delete
    ''' the folder and all its contents.
    ''' </summary>
    Public Overrides Function DeletePrompt(isGoingDeleteSelectedReport As Boolean) As String
        Dim sb As New StringBuilder
        If isGoingDeleteSelectedReport Then
            sb.AppendLine(Literals.TheCurrentActiveReportIsInsideTheFolderYouAreAboutToDelete)
            sb.AppendLine()
        End If
        sb.AppendLine(String.Format(Literals.AskWantToDeleteTheFolderParameterBetweenQuotesAndAllItsContents, Item.Name))
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Menu order is properties first, then the inherited commands, then documentation open and
    ''' edit, and delete last.
    ''' </summary>
    Public Overrides Iterator Function Commands() As IEnumerable(Of Comando)
        Yield ShowPropertiesCommand
        For Each command As Comando In MyBase.Commands()
            Yield command
        Next

        ' The edit command receives the open command as its first argument, along with the
        ' read-only predicate.
        Dim doc = Item.CreateOpenDocumentationCommand
        Yield doc
        Yield Item.CreateEditDocumentationCommand(doc, Function(a) Not GlobalViewModel.Singleton.IsReadOnly(Dashboard))
        Yield Me.DeleteCommand
    End Function
End Class
End Namespace
