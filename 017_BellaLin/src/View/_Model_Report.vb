' Builds the dashboard tree of reports and business items out of three kinds of nodes: a catalog
' node, a report node with its sheets below it, and a sheet node. Each node gets its children from
' the ObtenedorHijos delegate, turns each child into a node with ConstructorNodos, and shows its
' menu entries through Comandos. The report and sheet nodes keep their text, icon and selection in
' step by handling change events from the ReportViewModel and the Sheet. Sheet inserts, removals
' and moves on a report node are passed on to its ReportViewModel.
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.DXFunctions

Namespace BellaLin.View

    ''' <summary>
    ''' Root catalog node that lists the catalog's business items and, when needed, one grouping
    ''' node for the user business items.
    ''' </summary>
    Public Class NodesReportCatalog : Inherits DorsaVel.NodeCatalogView

        Friend WithEvents Dashboard As Dashboard
        Private Receptor As DorsaVel.Reports.IBusinessItemReceiver
        Private CatalogView As CatalogViewBase
        Private ReadOnly NewBusinessItemCommand As New Wpf.Comando(Literals.NewItem, Sub() NewBusinessItem(), Nothing)
        Private ReadOnly NewFolderCommand As New Wpf.Comando(Literals.NewFolder, Sub() NewFolder(), Nothing)

        Public Sub New(ByVal dashboard As Dashboard, ByVal receptor As DorsaVel.Reports.IBusinessItemReceiver, ByVal catView As CatalogViewBase)
            MyBase.New(catView, receptor, False)

            Me.Dashboard = dashboard
            Me.Receptor = receptor
            Me.CatalogView = catView
            ' GetChildren already yields finished nodes, so ConstructorNodos only casts each one.
            Me.ObtenedorHijos = AddressOf GetChildren
            Me.ConstructorNodos = Function(node) CType(node, Wpf.Nodo)
            Me.Comandos = {NewBusinessItemCommand, NewFolderCommand}
        End Sub

        ''' <summary>
        ''' Dashboard is declared WithEvents, so assigning a different Dashboard moves this handler
        ''' to the new object.
        ''' </summary>
        Private Sub OnDashboardCatalogUpdated(sender As Object, e As EventArgs) Handles Dashboard.CatalogUpdated
            Me.Actualizar()
        End Sub

        Private NodeUserBusinessItems As NodesReportBusinessItems
        ''' <summary>
        ''' When the user items node exists, the work goes to it. Otherwise a temporary node runs
        ''' the command and is attached only if it then holds at least one item. If the command
        ''' added nothing (Items.Count 0), the node is dropped, so no empty group appears.
        ''' </summary>
        Private Sub NewBusinessItem()
            If NodeUserBusinessItems IsNot Nothing Then
                Me.NodeUserBusinessItems.NewBusinessItemCommand.Execute()
            Else
                Dim newNodeUserBusinessItems As New NodesReportBusinessItems(Dashboard, Receptor)
                newNodeUserBusinessItems.NewBusinessItemCommand.Execute()
                If CType(newNodeUserBusinessItems, System.Windows.Controls.ItemsControl).Items.Count > 0 Then
                    Me.NodeUserBusinessItems = newNodeUserBusinessItems
                    Me.AddItem(newNodeUserBusinessItems)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Works like NewBusinessItem, but for folders: the temporary node is kept only if the
        ''' folder command gave it children.
        ''' </summary>
        Private Sub NewFolder()
            If NodeUserBusinessItems IsNot Nothing Then
                Me.NodeUserBusinessItems.NewFolderCommand.Execute()
            Else
                Dim newNodeUserBusinessItems As New NodesReportBusinessItems(Dashboard, Receptor)
                newNodeUserBusinessItems.NewFolderCommand.Execute()
                If CType(newNodeUserBusinessItems, System.Windows.Controls.ItemsControl).Items.Count > 0 Then
                    Me.NodeUserBusinessItems = newNodeUserBusinessItems
                    Me.AddItem(newNodeUserBusinessItems)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Unlike the command paths, this creates and attaches the grouping node before the item is
        ''' added. AddNewChild then always has a node to receive the item.
        ''' </summary>
        Friend Sub CreateNewItem(ByVal item As UserBusinessItem)
            If Me.NodeUserBusinessItems Is Nothing Then
                Me.NodeUserBusinessItems = New NodesReportBusinessItems(Dashboard, Receptor)
                AddItem(Me.NodeUserBusinessItems)
            End If
            NodeUserBusinessItems.AddNewChild(item)
        End Sub

        ''' <summary>
        ''' Business items that are not UserBusinessItem become direct children. User items are
        ''' grouped under a single NodesReportBusinessItems node. That node is yielded only when the
        ''' dashboard has user items and the view is the full catalog. Each enumeration that yields
        ''' the node stores a fresh one in NodeUserBusinessItems, so later commands reach the latest
        ''' node.
        ''' </summary>
        Private Iterator Function GetChildren() As IEnumerable(Of Nodo)
            ' EmptyIfNull makes a null BusinessItemsViews yield no item nodes instead of failing.
            For Each businessItemView In Me.CatalogView.BusinessItemsViews.EmptyIfNull.Where(Function(item) TypeOf item.BusinessItem IsNot UserBusinessItem)
                Yield New NodeReportCatalogBusinessItem(Me, businessItemView, Me.Receptor, False)
            Next

            If Not Me.Dashboard.UserBusinessItems.IsNullOrEmpty AndAlso CatalogView.IsFullCatalogView Then
                Me.NodeUserBusinessItems = New NodesReportBusinessItems(Dashboard, Receptor)
                Yield Me.NodeUserBusinessItems
            End If

        End Function

    End Class

    ''' <summary>
    ''' Tree node for one Report. It builds its command list, opens the report on double click and
    ''' shows one NodeSheet per sheet.
    ''' </summary>
    Public Class NodeReport : Inherits NodeReportBase
        Implements INodeContainer(Of Sheet)
        Implements INodeContainerChooseItemValidator(Of Sheet)

        Private WithEvents ReportViewModel As ReportViewModel
        Private ReadOnly DuplicateCommand As DorsaVel.Comando

        ''' <summary>
        ''' The node of a report of the dashboard tree: its sheets below it, a double click opens it.
        ''' </summary>
        Public Sub New(report As IReportBase, wc As WindowContent)
            MyBase.New(report, wc.Dashboard, wc)
            ' The view model must be set before RefreshView, which reads its Name, and before
            ' Commands, which yields nothing while it is Nothing.
            ReportViewModel = wc.ReportViewModelFromReport(CType(report, Report))
            ' Duplication is enabled only while the dashboard is not read-only.
            DuplicateCommand = New DorsaVel.Comando(Literals.DuplicateReport, Sub() Duplicate(), Function() Not GlobalViewModel.Singleton.IsReadOnly(Dashboard))
            RefreshView()
            ' ToList runs the iterator once. The edit-documentation command therefore stays linked
            ' to the same open-documentation instance that appears in the list.
            Comandos = Commands().ToList()
            ComandoDobleClick = New DorsaVel.Comando(Sub() wc.OpenReport(CType(report, Report)))
            ObtenedorHijos = Function() CType(report, Report).Sheets
            ' Every sheet node shares this report's ReportViewModel, so sheet commands act on the
            ' same model.
            ConstructorNodos = Function(sheet) New NodeSheet(CType(sheet, Sheet), ReportViewModel)
        End Sub

        ''' <summary>
        ''' Uses the report's own 16px icon when set, and the default chart bitmap otherwise.
        ''' </summary>
        Private Sub RefreshView()
            If Item.Icon16 IsNot Nothing Then
                Icono = Item.Icon16.Value.ToImageSource
            Else
                Icono = Wpf.Recursos.BitmapImage("/Resources/img/16x16/document_chart.png")
            End If
            Texto = ReportViewModel.Name
        End Sub

        ''' <summary>
        ''' A Nothing property name means every property may have changed, so the node does a full
        ''' refresh. IsVisible is mirrored into the selection. Focus is queued at Render priority,
        ''' so it runs after the dispatcher handles the selection change instead of inside this
        ''' handler.
        ''' </summary>
        Private Sub OnReportViewModelPropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles ReportViewModel.PropertyChanged
            If e.PropertyName Is Nothing Then
                Me.RefreshView()
            ElseIf e.PropertyName = "Name" Then
                Texto = ReportViewModel.Name
            ElseIf e.PropertyName Is Nothing OrElse e.PropertyName = "IsVisible" Then
                IsSelected = ReportViewModel.IsVisible
                If IsSelected Then Me.Dispatcher.BeginInvoke(Sub() Focus(), System.Windows.Threading.DispatcherPriority.Render)
            End If
        End Sub

        ''' <summary>
        ''' Deleting the active report adds a warning line and a blank line before the quoted-name
        ''' question, so the message is three lines instead of one.
        ''' </summary>
        Public Overrides Function DeletePrompt(isGoingDeleteSelectedReport As Boolean) As String
            Dim message As New Text.StringBuilder
            If isGoingDeleteSelectedReport Then
                message.AppendLine(Literals.TheReportYouAreAboutToDeleteIsTheOneThatIsCurrentlyActive)
                message.AppendLine()
            End If

            message.AppendLine(String.Format(Literals.AskWantDeleteTheReportParameterBetweenQuotes, Item.Name))
            Return message.ToString
        End Function

        ''' <summary>
        ''' The layout is saved first (skipped if there is no view model) so that the copy is made
        ''' after the layout is stored. The parent is then refreshed so the new report node appears.
        ''' </summary>
        Private Sub Duplicate()
            ReportViewModel?.SaveLayout()
            Item.Cast(Of Report).Duplicate()
            Me.NodoPadre.Actualizar()
        End Sub

        ''' <summary>
        ''' Starts False, so the first right click on a read-only dashboard counts as a change.
        ''' </summary>
        Private LastTimeWasReadonly As Boolean
        ''' <summary>
        ''' Before the context menu appears, CanExecuteChanged is raised on every command only when
        ''' the read-only state has flipped since the last right click.
        ''' </summary>
        Protected Overrides Sub OnPreviewMouseRightButtonDown(e As System.Windows.Input.MouseButtonEventArgs)
            MyBase.OnPreviewMouseRightButtonDown(e)
            If LastTimeWasReadonly <> GlobalViewModel.Singleton.IsReadOnly(Dashboard) Then
                LastTimeWasReadonly = GlobalViewModel.Singleton.IsReadOnly(Dashboard)
                Comandos.EmptyIfNull.ForEach(Sub(c) c.RaiseCanExecuteChanged())
            End If
        End Sub

        Public Sub AddItemInModel(item As Sheet) Implements INodeContainer(Of Sheet).AddItemInModel
            Me.ReportViewModel.AddSheet(item)
        End Sub

        Public Sub InsertItemInModel(item As Sheet, indexItem As Sheet) Implements INodeContainer(Of Sheet).InsertItemInModel
            Me.ReportViewModel.InsertSheet(item, indexItem)
        End Sub

        ''' <summary>
        ''' Uses the removal that skips the confirmation prompt RemoveSheet would show.
        ''' </summary>
        Public Sub RemoveItemFromModel(item As Sheet) Implements INodeContainer(Of Sheet).RemoveItemFromModel
            Me.ReportViewModel.RemoveSheetWithoutConfirmation(item)
        End Sub

        ''' <summary>
        ''' Both arguments are ignored. The move goes ahead only if the user answers yes.
        ''' </summary>
        Public Function IsValidItem(initialObject As Object, item As Sheet) As Boolean Implements INodeContainerChooseItemValidator(Of Sheet).IsValidItem
            Return UserInteraction.Question(Literals.AskEnsureWantMoveSheetToThisNewPosition)
        End Function

        ''' <summary>
        ''' Order of the menu: Properties, Duplicate, open documentation, edit documentation (tied
        ''' to the open command and disabled when read-only), then Delete.
        ''' </summary>
        Public Iterator Function Commands() As IEnumerable(Of DorsaVel.Comando)
            If ReportViewModel Is Nothing Then Return
            Yield ReportViewModel.PropertiesCommand
            Yield DuplicateCommand
            Dim openDocumentationReportCommand = (CType(Item, IDocumentable)).CreateOpenDocumentationCommand
            Yield openDocumentationReportCommand
            Yield (CType(Item, IDocumentable)).CreateEditDocumentationCommand(openDocumentationReportCommand, Function() Not GlobalViewModel.Singleton.IsReadOnly(Dashboard))
            Yield DeleteCommand
        End Function

    End Class

    ''' <summary>
    ''' Tree node for one Sheet of a report. Its commands act on the shared ReportViewModel.
    ''' </summary>
    Public Class NodeSheet : Inherits Nodo
        Implements INodeReorganizable(Of Sheet)

        Public ReadOnly Property WindowContent As WindowContent
        Public ReadOnly Property ReportViewModel As ReportViewModel
        Private ReadOnly ChangeSelected As Boolean
        Private WithEvents _Sheet As Sheet

        Public ReadOnly Property Item As Sheet Implements INodeReorganizable(Of Sheet).Item
            Get
                Return _Sheet
            End Get
        End Property

        ''' <summary>
        ''' Each command acts on this node's sheet and is disabled while the ReportViewModel is
        ''' read-only.
        ''' </summary>
        Public ReadOnly Property InsertNewSheetCommand As New Wpf.Comando(Literals.NewSheet, Sub() Me.ReportViewModel.InsertNewSheet(Item), Function() Not Me.ReportViewModel.IsReadOnly) With {.Icono = CargarImagenDevExpress("actions", "AddFile_16x16.png")}
        Public ReadOnly Property DuplicateCommand As New Wpf.Comando(Literals.DuplicateSheet, Sub() Me.ReportViewModel.DuplicateSheet(Item), Function() Not Me.ReportViewModel.IsReadOnly) With {.Icono = CargarImagenDevExpress("edit", "Copy_16x16.png")}
        Public ReadOnly Property PropertiesCommand As New Wpf.Comando(Literals.Properties, Sub() Me.ReportViewModel.SheetProperties(Item), Function() Not Me.ReportViewModel.IsReadOnly)
        Public ReadOnly Property RemoveCommand As New Wpf.Comando(Literals.Delete, Sub() Me.ReportViewModel.RemoveSheet(Item), Function() Not Me.ReportViewModel.IsReadOnly) With {.Icono = Wpf.Recursos.BitmapImage("/Resources/img/16x16/delete2.png")}

        Public Sub New(sheet As Sheet, rvm As ReportViewModel)
            Me.ChangeSelected = ChangeSelected
            ' Assigns the backing field, because the auto property is ReadOnly.
            _ReportViewModel = rvm
            _Sheet = sheet
            Texto = sheet.Name
            Icono = CargarImagenDevExpress("actions", "New_16x16.png")
            ' Menu order: insert, duplicate, properties, the sheet's documentation commands, then
            ' delete last.
            Comandos = New Wpf.Comando() {InsertNewSheetCommand, DuplicateCommand, PropertiesCommand}.Concat(CType(sheet, IDocumentable).DocumentationCommands).Concat({RemoveCommand})
        End Sub

        ''' <summary>
        ''' Selects the node when its sheet becomes visible. Hiding the sheet does not clear the
        ''' selection.
        ''' </summary>
        Private Sub OnIsVisibleChanged() Handles _Sheet.IsVisibleChanged
            If Item.EsVisible AndAlso Not IsSelected Then
                IsSelected = True
            End If
        End Sub

        Private Sub OnNameChanged() Handles _Sheet.NameChanged
            Texto = Item.Name
        End Sub

    End Class

End Namespace
