' Hosts a DataPanel's grid control (DataPanelControl) as a docking panel inside a sheet, and turns
' view-model events into actions on the grid or on the owning SheetView. Construction fills in a
' missing query, creates the view model, subscribes to its events and may start an execution;
' ClearResources undoes that subscription and drops the panel reference. Maximizing floats the
' panel over the whole dock manager and leaves an empty placeholder in its old group, remembering
' the group and index so that minimizing can put it back. During drag and drop, the Ctrl key and
' the areas the panel shows decide whether the drill items area, the filters area or the header is
' highlighted. A drop on the header either adds a drill item or drops the object into the query's
' predicates.
Imports System.ComponentModel
Imports System.Windows
Imports BellaLin.Models
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Reports
Imports DevExpress.Xpf.Core.Native
Imports DevExpress.Xpf.Docking
Imports DevExpress.Xpf.Docking.VisualElements

Namespace BellaLin.View
Partial Public Class PanelView
    Inherits LayoutPanel


    Implements IDataGridViewContenedor

    ''' <summary>
    ''' Name under which LogTime.Log times the constructor body.
    ''' </summary>
    Friend Shared ReadOnly NewPanelLogName As String = $"New {GetType(PanelView).Name}"

    ' Creamos una clave privada solo de lectura para la propiedad CurrentView
    Private Shared ReadOnly CurrentViewPropertyKey As DependencyPropertyKey =
    DependencyProperty.RegisterReadOnly(
        "CurrentView",
        GetType(FrameworkElement),
        GetType(PanelView),
        New FrameworkPropertyMetadata())

    ''' <summary>
    ''' Public read-only face of CurrentView; only this class can write it, through the private key,
    ''' so bindings always see the view the grid control reports.
    ''' </summary>
    Public Shared ReadOnly CurrentViewProperty As DependencyProperty = CurrentViewPropertyKey.DependencyProperty


    ''' <summary>
    ''' Friend code sets this to mark the selected panel of a sheet; with default metadata it starts
    ''' as False.
    ''' </summary>
    Public Shared ReadOnly IsTheSelectedPanelInSheetProperty As DependencyProperty = _
        DependencyProperty.Register("IsTheSelectedPanelInSheet", _
        GetType(Boolean), GetType(PanelView), New FrameworkPropertyMetadata())


    Public Shared ReadOnly IsReadOnlyProperty As DependencyProperty = _
        DependencyProperty.Register("IsReadOnly", _
        GetType(Boolean), GetType(PanelView), New FrameworkPropertyMetadata())

    Public Property CurrentView As FrameworkElement
        Get
            Return CType(GetValue(CurrentViewProperty), FrameworkElement)
        End Get
        Private Set(ByVal value As FrameworkElement)
            SetValue(CurrentViewPropertyKey, value)
        End Set
    End Property

    Public Property IsTheSelectedPanelInSheet As Boolean
        Get
            Return CType(GetValue(IsTheSelectedPanelInSheetProperty), Boolean)
        End Get
        Friend Set(ByVal value As Boolean)
            SetValue(IsTheSelectedPanelInSheetProperty, value)
        End Set
    End Property

    Public Property IsReadOnly As Boolean
        Get
            Return CType(GetValue(IsReadOnlyProperty), Boolean)
        End Get
        Friend Set(ByVal value As Boolean)
            SetValue(IsReadOnlyProperty, value)
        End Set
    End Property

    Friend WithEvents _Panel As DataPanel
    Public ReadOnly Property Panel As DataPanel
        Get
            Return _Panel
        End Get
    End Property

    Private _SheetView As SheetView
    Public ReadOnly Property SheetView As SheetView
        Get
            Return _SheetView
        End Get
    End Property

    ''' <summary>
    ''' With this overload SheetView stays Nothing, and the rename and clear-selection handlers then
    ''' do nothing because they reach the sheet through ?.
    ''' </summary>
    Friend Sub New(ByVal panel As DataPanel)
        Me.New(panel, Nothing)
    End Sub

    Public Sub New(ByVal panel As DataPanel, ByVal sheetView As SheetView)
        _Panel = panel
        _SheetView = sheetView
        ' Order matters inside the timed block: InitializeComponent must create DataPanelControl
        ' before events or bindings touch it, and the query must exist before the view model is
        ' built on the panel.
        LogTime.Log(NewPanelLogName, Sub()
                                         InitializeComponent()

                                         ' A panel without a query gets an empty one built from
                                         ' its dashboard's catalog, so MultiPredicado and header
                                         ' drops find a query to work on.
                                         If Me.Panel.Consulta Is Nothing Then
                                             Me.Panel.Consulta = New Query(panel.Dashboard.Catalogo)
                                         End If

                                         Dim vm = New AnalysisPanelViewModel(panel)
                                         ' ClearResources later unsubscribes by reading
                                         ' DataContext back, so DataContext must remain this same
                                         ' view model until then.
                                         SubscribeViewModelEvents(vm)
                                         DataContext = vm

                                         ' Only panels flagged as needing it start executing when
                                         ' their view is built.
                                         If Me.Panel.TieneQueEjecutarse Then
                                             Me.Panel.ExcuteAsync()
                                         End If

                                         ' Under test, bindings on this view and on the grid
                                         ' control are evaluated at once instead of waiting for
                                         ' rendering.
                                         If CurrentDomain.IsTesting Then
                                             ForceEvaluateBindings()
                                             DataPanelControl.ForceEvaluateBindings()
                                         End If
                                     End Sub)
    End Sub

    ''' <summary>
    ''' Copies the grid control's current view into the read-only CurrentView each time the control
    ''' reports a change.
    ''' </summary>
    Private Sub OnCurrentViewChanged() Handles DataPanelControl.CurrentViewChanged
        CurrentView = DataPanelControl.CurrentView
    End Sub

    Private Sub Editor_Loaded(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles Me.Loaded
        ' The header template part is found by name, and its first visual child gets the handlers,
        ' so clicking the header focuses the panel and drags over it use the header logic.
        ' Unloaded repeats the same lookup to remove them.
        Dim Header = LayoutHelper.FindElementByName(Me, "PART_Header")

        If Header IsNot Nothing Then
            Dim borde As FrameworkElement = CType(Header.VisualChildren(False).First, FrameworkElement)
            AddHandler borde.PreviewMouseDown, AddressOf EditorHeader_OnPreviewMouseDown
            AddHandler borde.PreviewDrop, AddressOf EditorHeader_Drop
            AddHandler borde.PreviewDragOver, AddressOf EditorHeader_DragOver
        End If
    End Sub

    Private Sub Editor_Unloaded(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles Me.Unloaded
        Dim Header = LayoutHelper.FindElementByName(Me, "PART_Header")

        If Header IsNot Nothing Then
            Dim borde As FrameworkElement = CType(Header.VisualChildren(False).First, FrameworkElement)
            RemoveHandler borde.PreviewMouseDown, AddressOf EditorHeader_OnPreviewMouseDown
            RemoveHandler borde.PreviewDrop, AddressOf EditorHeader_Drop
            RemoveHandler borde.PreviewDragOver, AddressOf EditorHeader_DragOver
        End If
    End Sub

    ''' <summary>
    ''' These five subscriptions must match UnsubscribeViewModelEvents one for one; a handler left
    ''' attached keeps this view referenced by the view model.
    ''' </summary>
    Private Sub SubscribeViewModelEvents(ByVal vm As PanelViewModel)
        AddHandler vm.PanelUpdated, AddressOf OnPanelUpdated
        AddHandler vm.RequestClose, AddressOf OnRequestClose
        AddHandler vm.SelectionChanged, AddressOf OnSelectionChanged
        AddHandler vm.CopyRequest, AddressOf OnCopyRequest
        AddHandler vm.ChangeNameRequest, AddressOf OnChangeNameRequest
    End Sub

    Private Sub UnsubscribeViewModelEvents(ByVal vm As PanelViewModel)
        RemoveHandler vm.PanelUpdated, AddressOf OnPanelUpdated
        RemoveHandler vm.RequestClose, AddressOf OnRequestClose
        RemoveHandler vm.SelectionChanged, AddressOf OnSelectionChanged
        RemoveHandler vm.CopyRequest, AddressOf OnCopyRequest
        RemoveHandler vm.ChangeNameRequest, AddressOf OnChangeNameRequest
    End Sub

    ''' <summary>
    ''' After the view model reports an update, the grid reapplies its saved layout.
    ''' </summary>
    Private Sub OnPanelUpdated(ByVal sender As Object, ByVal e As EventArgs)
        DataPanelControl.RestoreLayout()
    End Sub

    Private Sub OnCopyRequest(ByVal sender As Object, ByVal e As CopyEventArgs)
        DataPanelControl.Copy(e)
    End Sub

    ''' <summary>
    ''' Renaming is delegated to the owning sheet; without a sheet the request is ignored.
    ''' </summary>
    Private Sub OnChangeNameRequest(ByVal sender As Object, ByVal e As EventArgs)
        SheetView?.RenamePanel(Me)
    End Sub

    ''' <summary>
    ''' A selection change can alter whether the sheet's clear-selection command may run, so the
    ''' sheet is told to re-query CanExecute.
    ''' </summary>
    Private Sub OnSelectionChanged(ByVal sender As Object, ByVal e As EventArgs)
        SheetView?.ClearSelectionCommand.RaiseCanExecuteChanged()
    End Sub

    ''' <summary>
    ''' A close requested by the view model still goes through Cerrar, so the user is asked to
    ''' confirm.
    ''' </summary>
    Private Sub OnRequestClose(ByVal sender As Object, ByVal e As EventArgs)
        Cerrar()
    End Sub

    ''' <summary>
    ''' Each command is created once per instance and calls this view's own method.
    ''' </summary>
    Private _MaximizeMinimizeCommand As Comando = New Comando(AddressOf MaximizeMinimize)
    Public ReadOnly Property MaximizeMinimizeCommand As Comando
        Get
            Return _MaximizeMinimizeCommand
        End Get
    End Property

    Private _AbrirMenuConsultaCommand As Comando = New Comando(AddressOf AbrirMenuConsulta)
    Public ReadOnly Property AbrirMenuConsultaCommand As Comando
        Get
            Return _AbrirMenuConsultaCommand
        End Get
    End Property

    Private _ClearSelectionCommand As Comando = New Comando(AddressOf ClearSelection)
    Public ReadOnly Property ClearSelectionCommand As Comando
        Get
            Return _ClearSelectionCommand
        End Get
    End Property

#Region " Maximizar/minimizar panel "

    ''' <summary>
    ''' Mantenemos guardados estos items para poder volver a meter
    ''' el panel minimizado en su sitio. Hay que guardarlo en el TAB
    ''' y aquí.
    ''' </summary>
    ''' <remarks></remarks>
    Private lastParentGroup As LayoutGroup
    Private emptyPanel As LayoutPanel ' Item vacío para que si meto este panel solo en la hoja (no quda vacía).
    ''' <summary>
    ''' Position of this panel within lastParentGroup before maximizing; Minimize reinserts it there
    ''' and then sets it to -1.
    ''' </summary>
    Private lastIndexWithinParent As Integer

    ''' <summary>
    ''' Gives the rectangle at origin (0,0) with the manager's actual size; a 1200x800 manager gives
    ''' Rect(0,0,1200,800).
    ''' </summary>
    Private Function CalcMaximizedBounds() As Rect
        Dim rc As New Rect(New Size(Manager.ActualWidth, Manager.ActualHeight))
        ' Los parámetros pueden ser negativos (para reducir el espacio en el que 
        ' saldra el panel maximizado)
        rc.Inflate(New Size(0, 0))
        Return rc
    End Function

    ''' <summary>
    ''' Parent is the floating group created in Maximize, so its FloatSize follows the manager's
    ''' render size while this handler is attached, from Maximize until Minimize.
    ''' </summary>
    Private Sub ActualizarFloatingSize(ByVal sender As Object, ByVal e As SizeChangedEventArgs)
        ' Al maximizar, si redimensionan la hoja (al principio si aparece un mensaje de leyenda
        ' o cambia el estado de la aplicación (pasa a pantalla completa o a modo ventana), cambia
        ' el espacio para el panel maximizado,
        CType(Parent, BaseLayoutItem).FloatSize = Manager.RenderSize
    End Sub

    ''' <summary>
    ''' Toggles on IsFloating: Maximize leaves the panel floating, so the next call puts it back.
    ''' </summary>
    Friend Sub MaximizeMinimize()
        If IsFloating Then
            Minimize()
        Else
            Maximize()
        End If
    End Sub

    ''' <summary>
    ''' Reverse of Maximize; relies on lastParentGroup, lastIndexWithinParent and emptyPanel set by
    ''' an earlier Maximize.
    ''' </summary>
    Private Sub Minimize()
        ' Al maximizar, si redimensionan la hoja (al principio si aparece un mensaje de leyenda
        ' o cambia el estado de la aplicación (pasa a pantalla completa o a modo ventana), cambia
        ' el espacio para el panel maximizado. En cuanto lo minimizo, hay que dejar de hacer
        ' caso de esto.
        RemoveHandler Manager.SizeChanged, AddressOf ActualizarFloatingSize

        ' Guardamos el estado del panel actual
        SaveLayout()
        ' Lo volvemos a poner en el mismo sitio que antes
        Manager.DockController.Insert(lastParentGroup, Me, lastIndexWithinParent)
        ' The placeholder is removed only after this panel is back in the group.
        lastParentGroup.Remove(emptyPanel)
        ' Makes the restored panel the active dock item again.
        CType(Manager.DockController, IActiveItemOwner).Activate(Me)
        ' Restauramos el estado del panel actual
        RestoreLayout()
        ' Lo marcamos como minimizado
        emptyPanel = Nothing
        ' -1 marks that no maximized position is being kept.
        lastIndexWithinParent = -1

        ' Restores the docked permissions that Maximize switched off; floating stays off while
        ' docked.
        AllowFloat = False
        AllowDrag = True
        AllowSizing = True
        AllowClose = True
    End Sub

    Private Sub Maximize()
        ' Lo marcamos como maximizado
        AllowFloat = True
        AllowDrag = False
        AllowSizing = False
        AllowClose = False
        ' Group and index are captured before Float moves the panel out of this group.
        lastParentGroup = Parent
        lastIndexWithinParent = lastParentGroup.Items.IndexOf(Me)
        emptyPanel = New LayoutPanel()
        ' The placeholder is appended at the end, so the stored index is not shifted: a panel at
        ' index 1 of 3 items leaves the placeholder at index 3, and Minimize reinserts the panel
        ' at 1.
        Manager.DockController.Insert(lastParentGroup, emptyPanel, lastParentGroup.Items.Count)
        ' Guardamos el estado del panel actual
        SaveLayout()
        ' Hacemos un floating con el panel actual
        Dim floatGroup = Manager.DockController.Float(Me)
        ' Hacemos que ocupe todo el espacio
        Dim rc = CalcMaximizedBounds()
        ' The floating group is destroyed when its children close, so closing the maximized panel
        ' does not leave an empty floating window.
        CType(floatGroup, LayoutGroup).DestroyOnClosingChildren = True
        ' Lets bindings in the floating group reach this view's properties and commands.
        CType(floatGroup, FrameworkElement).DataContext = Me
        floatGroup.FloatLocation = New Point(rc.X, rc.Y)
        CType(floatGroup, BaseLayoutItem).FloatSize = New Size(rc.Width, rc.Height)
        ' Restauramos el estado (lo deja en floating).
        RestoreLayout()
        ' From here until Minimize, resizes of the manager resize the maximized panel.
        AddHandler Manager.SizeChanged, AddressOf ActualizarFloatingSize
    End Sub

#End Region

    ''' <summary>
    ''' Maximize and Minimize bracket every dock move with SaveLayout and RestoreLayout so the
    ''' grid's layout survives being reparented.
    ''' </summary>
    Public Sub SaveLayout() Implements IDataGridViewContenedor.SaveLayout
        DataPanelControl.SaveLayout()
    End Sub

    Public Sub RestoreLayout() Implements IDataGridViewContenedor.RestoreLayout
        DataPanelControl.RestoreLayout()
    End Sub

    ''' <summary>
    ''' Opens the dock manager's context menu for this panel.
    ''' </summary>
    Public Sub AbrirMenuConsulta()
        Manager.ShowContextMenu(Me)
    End Sub

    Public Sub ClearSelection()
        DataPanelControl.ClearSelection()
    End Sub


    ''' <summary>
    ''' A click on the header focuses the panel.
    ''' </summary>
    Private Sub EditorHeader_OnPreviewMouseDown(ByVal sender As Object, ByVal e As Input.MouseEventArgs)
        Focus()
    End Sub

    ''' <summary>
    ''' Header drops work only when the query may be changed. In a multi-drag each business item is
    ''' handled on its own and folders are skipped; a single drag passes the dragged object whatever
    ''' its type.
    ''' </summary>
    Private Sub EditorHeader_Drop(ByVal sender As Object, ByVal e As DragEventArgs)
        If Panel.AllowChangesOnQuery Then
            Dim draggingObject = DragDropHelper.DraggingObject
            If e.IsMultiDrag Then
                For Each i In e.MultiDragValues(Of ICommonBusinessItem)
                    If Not i.EsCarpeta Then
                        HandleDropOnHeader(i)
                    End If
                Next
                e.Handled = True
            ElseIf draggingObject IsNot Nothing Then
                HandleDropOnHeader(draggingObject)
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing when the panel has no query; the constructor normally supplies one.
    ''' </summary>
    Public Function MultiPredicado() As MultiPredicate
        Return Panel.Consulta?.Predicates
    End Function

    ''' <summary>
    ''' With Ctrl held the object becomes a new drill item through the view model; otherwise it is
    ''' dropped into the query's predicates with both extra arguments left as Nothing.
    ''' </summary>
    Private Sub HandleDropOnHeader(ByVal item As Object)
        'La tecla control está apretada para añadir un objeto filtrado
        If Device.IsControlKeyDown Then
            CType(DataContext, PanelViewModel).TryCreateNewDrillItemFromObject(item)
        Else
            MultiPredicado().DropItem(item, Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Any drop on the panel makes it the active panel first.
    ''' </summary>
    Private Sub EditorConsulta_PreviewDrop() Handles Me.PreviewDrop
        IsActive = True
    End Sub

    ''' <summary>
    ''' Rejects with no drop effect anything that is not an ObjetoFiltrado, not a PredicateBase and
    ''' not a non-folder business item; a folder item gets None, a PredicateBase gets highlighted.
    ''' Both branches mark the event handled.
    ''' </summary>
    Private Sub EditorHeader_DragOver(ByVal sender As Object, ByVal e As DragEventArgs)
        If Panel.AllowChangesOnQuery Then
            Dim obj = DragDropHelper.DraggingObject
            If Not TypeOf obj Is ObjetoFiltrado _
                AndAlso Not TypeOf obj Is PredicateBase _
                AndAlso (Not TypeOf obj Is ICommonBusinessItem _
                OrElse CType(obj, ICommonBusinessItem).EsCarpeta) Then
                e.Effects = DragDropEffects.None
                e.Handled = True
            Else
                HighlightDropDestinationIfNeeded()
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' The grid forwards drag-overs it did not handle, so they get the same treatment as drags over
    ''' the panel body.
    ''' </summary>
    Public Sub Grid_PreviewDragOverUnHandled(ByVal sender As System.Object, ByVal e As System.Windows.DragEventArgs) Implements Wpf.Reports.IDataGridViewContenedor.Grid_PreviewDragOverUnHandled

        Editor_DragOver(sender, e)
    End Sub

    Friend Sub Editor_DragOver(ByVal sender As Object, ByVal e As DragEventArgs) Handles Me.DragOver
        ' Skipped while the header is highlighted, so that highlight stays until a drop or a drag
        ' leave clears it.
        If Panel.AllowChangesOnQuery AndAlso ElementoAdornadoActual Is Nothing Then
            HighlightDropDestinationIfNeeded()
        End If
    End Sub

    ''' <summary>
    ''' On drop or drag leave every highlight is removed, both inside the grid control and on the
    ''' header.
    ''' </summary>
    Private Sub DesadornarDestinoFiltro() Handles Me.PreviewDrop, Me.PreviewDragLeave
        DataPanelControl.UnhighlightAll()
        UnhighlightHeader()
    End Sub

    ''' <summary>
    ''' Ctrl with a drill-droppable object lights the drill area if navigation is shown, else the
    ''' header; no Ctrl with a predicate-droppable object lights the filters area if filters are
    ''' shown, else the header; otherwise nothing changes. Example: Ctrl held and navigation hidden
    ''' clears the grid highlights and lights the header.
    ''' </summary>
    Private Sub HighlightDropDestinationIfNeeded()
        Dim obj = DragDropHelper.DraggingObject
        Dim cabeceraEstaIluminada As Boolean = False


        If Device.IsControlKeyDown AndAlso
            DataPanelControl.CanDropToDrillItemsArea(obj) Then

            If Panel.ShowNavigation Then

                DataPanelControl.HighlightDrillItemsContainer()
                UnhighlightHeader()
            Else
                cabeceraEstaIluminada = True
            End If

        ElseIf Not Device.IsControlKeyDown AndAlso
            DataPanelControl.CanDropToPredicatesArea(obj) Then

            If Panel.ShowFilters Then

                DataPanelControl.HighlightPredicatesContainer()
                UnhighlightHeader()
            Else
                cabeceraEstaIluminada = True
            End If

        End If


        If cabeceraEstaIluminada Then

            DataPanelControl.UnhighlightAll()
            HighlightHeader()

        End If
    End Sub

#Region "Ilumina la cabecera cuando arrastras un drillItem"

    ''' <summary>
    ''' Non-Nothing only while the header is highlighted; Editor_DragOver checks it to leave that
    ''' highlight alone.
    ''' </summary>
    Private ElementoAdornadoActual As DockPaneHeaderPresenter

    Private Sub HighlightHeader()
        ' Assumes the PART_Header part is a DockPaneHeaderPresenter.
        ElementoAdornadoActual = CType(LayoutHelper.FindElementByName(Me, "PART_Header"), DockPaneHeaderPresenter)
        ElementoAdornadoActual.Background = Media.Brushes.LightBlue
    End Sub

    Private Sub UnhighlightHeader()
        If ElementoAdornadoActual IsNot Nothing Then
            ElementoAdornadoActual.Background = Media.Brushes.Transparent
            ElementoAdornadoActual = Nothing
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Adorners for this container are drawn over the whole panel.
    ''' </summary>
    Public ReadOnly Property AdornerArea As System.Windows.Media.Visual Implements Wpf.Reports.IDataGridViewContenedor.AdornerArea
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Provisional. Hay objetos que cuando se elimina el filtro padre si debe reejecutarse
    ''' este panel
    ''' </summary>
    Public Sub PanelView_OnKeyUp(ByVal sender As Object, ByVal e As Input.KeyEventArgs) Handles Me.KeyUp
        ' F5 reruns the query when the key is released.
        If e.Key = Input.Key.F5 Then Panel.ReejecutarConsulta()
    End Sub

    Public Sub PanelView_OnKeyDown(ByVal sender As Object, ByVal e As Input.KeyEventArgs) Handles Me.KeyDown
        ' Ctrl+C runs the view model's copy command and stops further handling of the key.
        If e.Key = Input.Key.C AndAlso Device.IsControlKeyDown Then
            CType(DataContext, PanelViewModel).CopiarCommand.Execute()
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Nothing happens unless the user confirms. The three reference checks throw before anything
    ''' is deleted, so a lost reference never leaves the panel's data deleted while it stays docked.
    ''' </summary>
    Friend Sub Cerrar()
        If UserInteraction.Question(Literals.AskEnsureWantDeleteThisPanel) Then
            If Panel Is Nothing Then
                Throw New SydadexException(Literals.TheReferenceToThePanelHasBeenLost)
            End If
            If Manager Is Nothing Then
                Throw New SydadexException(Literals.TheReferenceToThePanelManagerHasBeenLost)
            End If
            If Manager.DockController Is Nothing Then
                Throw New SydadexException(Literals.TheReferenceToThePanelControllerHasBeenLost)
            End If
            Panel.Eliminar()
            Manager.DockController.Close(Me)
        End If
    End Sub

    ''' <summary>
    ''' Base closing runs first, then this view's resources are released.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As CancelEventArgs)
        MyBase.OnClosing(e)
        ClearResources()
    End Sub

    ''' <summary>
    ''' Unsubscribing reads the view model from DataContext, so it must run before DataContext is
    ''' cleared; afterwards Panel returns Nothing and Cerrar would throw.
    ''' </summary>
    Friend Sub ClearResources()
        DataPanelControl.ClearResources()
        UnsubscribeViewModelEvents(CType(DataContext, PanelViewModel))
        DataContext = Nothing
        _Panel = Nothing
    End Sub

End Class
End Namespace
