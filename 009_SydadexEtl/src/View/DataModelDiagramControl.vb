' Shows one table of a data model as a diagram, next to a tree of all tables and a list of the
' tables that depend on the table picked inside the diagram. Double-clicks in either tree or on a
' diagram node, a change of the tree root and a data-model refresh all lead into
' SetSelectedItemAndReaplyDiagramSelection, which sets the private selection. That selection
' builds a new root diagram node, and the root node's change callback redraws the diagram through
' ShowRootNode. Picking a node inside the diagram sets SelectedDiagramTable, which then fills
' ChildrenNodes. The tree views and the diagram come from the template, so most paths expect
' OnApplyTemplate to have run first.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Input
Imports ValmeZo
Imports ValmeZo.ExtensionesDeDataModel
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Controls

Namespace Sydadex.Etl.View
    ''' <summary>
    ''' Control de diagrama para el views del tipo datamodel whiteboard
    ''' </summary>
    Public Class DataModelDiagramControl
        Inherits Control

#Region "Dependency Properties"
        '============================================================================================================================================
        'Campos de DependencyProperties
        '============================================================================================================================================
        ''' <summary>
        ''' Proyecto
        ''' </summary>
        Public Shared ReadOnly ProjectProperty As DependencyProperty = DependencyProperty.Register("Project", GetType(Proyecto), GetType(DataModelDiagramControl))
        ''' <summary>
        ''' Modelo de datos a utilizar
        ''' </summary>
        Public Shared ReadOnly DataModelProperty As DependencyProperty = DependencyProperty.Register("DataModel", GetType(IDataModel), GetType(DataModelDiagramControl))
        ''' <summary>
        ''' Entidad seleccionada en el treeview
        ''' </summary>
        Public Shared ReadOnly SelectedItemProperty As DependencyProperty = DependencyProperty.Register("SelectedItem", GetType(ITableModel), GetType(DataModelDiagramControl), New FrameworkPropertyMetadata(New PropertyChangedCallback(AddressOf OnSelectedItemPropertyChanged)))
        ''' <summary>
        ''' Backing field for the internal selection; it is compared by reference, so a different
        ''' instance of the same table counts as a new selection.
        ''' </summary>
        Private _PrivateSelectedItem As ITableModel
        ''' <summary>
        ''' Nodo raíz del diagrama. Es un DiagramNodeTableModelEtl con la tabla seleccionada.
        ''' </summary>
        Private Shared ReadOnly RootNodePropertyKey As DependencyPropertyKey = DependencyProperty.RegisterReadOnly("RootNode", GetType(DiagramNodeTableModel), GetType(DataModelDiagramControl), New FrameworkPropertyMetadata(Nothing, New PropertyChangedCallback(AddressOf OnRootNodePropertyChanged)))
        ''' <summary>
        ''' Public read-only identifier; only this class holds the key, so RootNode can only be set
        ''' internally.
        ''' </summary>
        Public Shared ReadOnly RootNodeProperty As DependencyProperty = RootNodePropertyKey.DependencyProperty
        ''' <summary>
        ''' Lista de nodos hijos 
        ''' </summary>
        Private Shared ReadOnly ChildrenNodesPropertyKey As DependencyPropertyKey = DependencyProperty.RegisterReadOnly("ChildrenNodes", GetType(IEnumerable(Of NodeTableModel)), GetType(DataModelDiagramControl), New FrameworkPropertyMetadata(Nothing))
        ''' <summary>
        ''' Read-only to callers; filled from the data model each time SelectedDiagramTable changes.
        ''' </summary>
        Public Shared ReadOnly ChildrenNodesProperty As DependencyProperty = ChildrenNodesPropertyKey.DependencyProperty
        ''' <summary>
        ''' La tabla seleccionada en el control de vista diagrama
        ''' </summary>
        Public Shared ReadOnly SelectedDiagramTableProperty As DependencyProperty = DependencyProperty.Register("SelectedDiagramTable", GetType(ITableModel), GetType(DataModelDiagramControl), New FrameworkPropertyMetadata(New PropertyChangedCallback(AddressOf OnSelectedDiagramTablePropertyChanged)))

#End Region

#Region "Constructors"
        '============================================================================================================================================
        'Constructor
        '============================================================================================================================================
        Shared Sub New()
            ' Loads the theme dictionary once per type, because the shared constructor runs before
            ' the first instance is created.
            Dim appDictionary As New ResourceDictionary With {
                .Source = New Uri("pack://application:,,,/TelviZo;component/View/Themes/DataModelDiagramControlTemplate.xaml", UriKind.Absolute)
            }
            ' The template stored in the dictionary under this control's type becomes the default
            ' Template for every instance, so the PART_ elements looked up in OnApplyTemplate must
            ' exist in it.
            TemplateProperty.OverrideMetadata(GetType(DataModelDiagramControl), New FrameworkPropertyMetadata(appDictionary(GetType(DataModelDiagramControl))))
        End Sub
#End Region

#Region "Properties"
        '============================================================================================================================================
        'Properties
        '============================================================================================================================================
        Public Property Project As Proyecto
            Get
                Return GetValue(ProjectProperty)
            End Get
            Set
                SetValue(ProjectProperty, Value)
            End Set
        End Property
        Public Property DataModel As IDataModel
            Get
                Return GetValue(DataModelProperty)
            End Get
            Set
                SetValue(DataModelProperty, Value)
            End Set
        End Property
        Public Property SelectedItem As ITableModel
            Get
                Return GetValue(SelectedItemProperty)
            End Get
            Set
                SetValue(SelectedItemProperty, Value)
            End Set
        End Property
        Private Shared Sub OnSelectedItemPropertyChanged(dmdc As DataModelDiagramControl, e As DependencyPropertyChangedEventArgs)
            If e.NewValue IsNot dmdc.PrivateSelectedItem Then
                dmdc.SelectedItem = e.NewValue
            End If
        End Sub
        ''' <summary>
        ''' Internal selection that drives the diagram; SelectedItem only mirrors it outward.
        ''' </summary>
        Private Property PrivateSelectedItem As ITableModel
            Get
                Return _PrivateSelectedItem
            End Get
            Set
                If Value IsNot PrivateSelectedItem Then
                    ' The field is written before SelectedItem, so when the SelectedItem callback
                    ' runs, its new value already equals PrivateSelectedItem and the setter is not
                    ' entered a second time.
                    _PrivateSelectedItem = Value
                    SelectedItem = Value
                    If Value Is Nothing Then
                        ' A Nothing selection clears the root, and its change callback leaves the
                        ' diagram empty.
                        SetValue(RootNodePropertyKey, Nothing)
                    Else
                        SydadexApplication.ExecuteLongAction(
                            Sub()
                                ' The diagram for the table is built from the table and the whole
                                ' DataModel; assigning the wrapped node to RootNode raises
                                ' OnRootNodePropertyChanged, which redraws.
                                Dim diagramTable As New EntityDiagram(Value, DataModel)
                                SetValue(RootNodePropertyKey, New DiagramNodeTableModelEtl(diagramTable, Project))
                            End Sub, Nothing)
                    End If
                    ' Marks, in the tables tree, the nodes whose table is the same instance as the
                    ' new selection; this needs TreeViewTables, so it only works once the template
                    ' has been applied.
                    TreeViewTables.MarcarNodos(Function(node)
                                                   Return TypeOf node Is NodeTableModelEtl AndAlso node.Cast(Of NodeTableModelEtl).Table Is Value
                                               End Function)
                End If
            End Set
        End Property
        Public ReadOnly Property RootNode As DiagramNodeTableModel
            Get
                Return GetValue(RootNodeProperty)
            End Get
        End Property
        Public ReadOnly Property ChildrenNodes As IEnumerable(Of NodeTableModel)
            Get
                Return GetValue(ChildrenNodesProperty)
            End Get
        End Property
        Public Property SelectedDiagramTable As ITableModel
            Get
                Return GetValue(SelectedDiagramTableProperty)
            End Get
            Set
                ' Any outside assignment throws; the control changes the value only through
                ' SetValue from diagram selection and reselection logic.
                Throw New SydadexException(String.Format(ValmeZo.Language.Literals.ThePropertyParameterIsReadOnlyAndItsValueCannotBeSetExternally, NameOf(SelectedDiagramTable)))
            End Set
        End Property
        Private Shared Sub OnSelectedDiagramTablePropertyChanged(dmdc As DataModelDiagramControl, e As DependencyPropertyChangedEventArgs)
            ' With no table picked in the diagram, the dependent list becomes Nothing rather than
            ' an empty list.
            If e.NewValue Is Nothing Then
                dmdc.SetValue(ChildrenNodesPropertyKey, Nothing)
            Else
                ' FindTableChildren results are wrapped as NodeTableModelEtl with the current
                ' Project; a Nothing result is treated as no children, and ToList builds the list
                ' once so the binding does not re-run the query.
                dmdc.SetValue(ChildrenNodesPropertyKey, dmdc.DataModel.FindTableChildren(e.NewValue).EmptyIfNull.Select(Function(child) New NodeTableModelEtl(child, dmdc.Project)).ToList)
            End If
        End Sub

        ''' <summary>
        ''' Treeview de las tablas
        ''' </summary>
        Private WithEvents TreeViewTables As TreeViewExtendido
        ''' <summary>
        ''' Treeview de las tablas dependientes de la seleccionada
        ''' </summary>
        Private WithEvents TreeViewDependantTables As TreeViewExtendido
        ''' <summary>
        ''' Diagram surface from the template; its node double-clicks and selection changes drive
        ''' navigation and the dependent list.
        ''' </summary>
        Private WithEvents DiagramView As DiagramView
#End Region

#Region "Methods"
        '============================================================================================================================================
        'Efectúa los bindings y localiza los elementos del template
        '============================================================================================================================================
        Public Overrides Sub OnApplyTemplate()
            MyBase.OnApplyTemplate()
            ' Part names must match the template; when a part is missing the field stays unset and
            ' the handlers that depend on it are not attached.
            TreeViewTables = FindTemplateElement(Of TreeViewExtendido)(Me, "PART_TreeViewTables")
            TreeViewDependantTables = FindTemplateElement(Of TreeViewExtendido)(Me, "PART_TreeViewDependantTables")
            DiagramView = FindTemplateElement(Of DiagramView)(Me, "PART_DiagramView")
            ' A root node assigned before the template existed was skipped by ShowRootNode, so it
            ' is drawn here now that DiagramView is known.
            ShowRootNode()
            ' This throws only when SelectedItem has a binding whose mode is not OneWayToSource;
            ' with no binding the nullable comparison gives Nothing, which If treats as false.
            If GetBindingExpression(SelectedItemProperty)?.ParentBinding?.Mode <> BindingMode.OneWayToSource Then Throw New SydadexException(String.Format(ValmeZo.Language.Literals.ThePropertyParameterIsReadOnlyAndCannotBeSetByBinding, NameOf(SelectedDiagramTable)))
        End Sub
        ''' <summary>
        ''' The diagram shows the root node (the selected table), expanded; a new root replaces the old diagram.
        ''' </summary>
        Private Shared Sub OnRootNodePropertyChanged(dmdc As DataModelDiagramControl, e As DependencyPropertyChangedEventArgs)
            dmdc.ShowRootNode()
        End Sub
        Private Sub ShowRootNode()
            ' Before the template is applied there is nothing to draw into; OnApplyTemplate calls
            ' this again later.
            If DiagramView Is Nothing Then Return
            ' Nodes and links are both cleared, so the diagram never shows leftovers from the
            ' previous root.
            DiagramView.Nodes.Clear()
            DiagramView.Links.Clear()
            If RootNode IsNot Nothing Then
                DiagramView.AddNodo(RootNode)
                ' The root is added first and then expanded, so its related tables appear around
                ' it before the view is updated.
                RootNode.Expandir()
            End If
            DiagramView.UpdateDiagramView()
        End Sub
        ''' <summary>
        ''' Actualiza el modelo de datos configurado
        ''' </summary>
        Public Sub UpdateDataModel()
            ' Without a data model there is nothing to refresh, and the trees are left as they
            ' are.
            If DataModel IsNot Nothing Then
                'Cach clean
                DataModel.Forget
                ' The table list is rebuilt after the cache is dropped, so it reads fresh data.
                RefreshTables()
            End If
        End Sub
        ''' <summary>
        ''' Refresca la lista de tablas
        ''' </summary>
        Public Sub RefreshTables()
            'Refresca el primer nivel del treeview de tablas
            TreeViewTables.NodoPadre.Actualizar()
            ' The current selection is looked up again by Identifier in the refreshed model; if
            ' FindTable returns a new instance, the reference check in PrivateSelectedItem treats
            ' it as a change and the diagram is rebuilt.
            If PrivateSelectedItem IsNot Nothing Then
                SetSelectedItemAndReaplyDiagramSelection(DataModel.FindTable(PrivateSelectedItem.Identifier))
            End If
        End Sub
        ''' <summary>
        ''' Selecciona un item en las colecciones y reaplica a la colección del diagrama el nuevo estado
        ''' </summary>
        Private Sub SetSelectedItemAndReaplyDiagramSelection(newSelectedItem As ITableModel)
            ' The diagram selection is captured before the change, because rebuilding the root can
            ' clear it.
            Dim oldDiagramTable = SelectedDiagramTable
            PrivateSelectedItem = newSelectedItem
            ' Covers the case where the change left the diagram without a picked table: the
            ' previously picked table is looked for by reference among the new diagram nodes and
            ' selected again if it is there.
            If oldDiagramTable IsNot Nothing AndAlso SelectedDiagramTable Is Nothing Then
                'El diagrama a resetearse, nos guardamos la ultima selección
                Dim diagramNodeInOldSelection = DiagramView.Nodes.FirstOrDefault(Function(n) TypeOf n Is DiagramNodeTableModel AndAlso n.Cast(Of DiagramNodeTableModel).EntityDiagram.Table Is oldDiagramTable)
                If diagramNodeInOldSelection IsNot Nothing Then
                    ' When the control is visible the selection is applied at once; otherwise it
                    ' is queued at Render priority so it lands once the diagram is laid out.
                    If IsVisible Then
                        DiagramView.SelectedItems.Add(diagramNodeInOldSelection)
                    Else
                        'En otra pestaña, pedimos la selección para el ciclo de renderizado
                        Dispatcher.BeginInvoke(Sub()
                                                   DiagramView.SelectedItems.Add(diagramNodeInOldSelection)
                                               End Sub, System.Windows.Threading.DispatcherPriority.Render)
                    End If
                Else
                    ' The old table is not in the new diagram, so the diagram selection is
                    ' cleared, and with it the dependent list.
                    SetValue(SelectedDiagramTableProperty, Nothing)
                End If
            ElseIf oldDiagramTable IsNot SelectedDiagramTable Then
                ' Any other change of the picked diagram table since the capture also clears it,
                ' so the dependent list never describes a table that is no longer current.
                SetValue(SelectedDiagramTableProperty, Nothing)
            End If
        End Sub
        '============================================================================================================================================
        'Selecciona el nodo en el diagrama view
        '============================================================================================================================================
        Private Sub OnTreeViewMouseTablesDoubleClick(sender As Object, e As MouseButtonEventArgs) Handles TreeViewTables.MouseDoubleClick
            If TypeOf e.OriginalSource Is DependencyObject Then
                ' The click may land on any inner visual, so the nearest NodeTableModelEtl
                ' ancestor identifies the table; clicks outside a node do nothing.
                Dim node = CType(e.OriginalSource, DependencyObject).VisualTreeAncestor(Of NodeTableModelEtl)
                If node IsNot Nothing Then SetSelectedItemAndReaplyDiagramSelection(node.Table)
            End If
        End Sub
        Private Sub OnTreeViewTablesNodoPadreChanged(sender As Object, e As EventArgs) Handles TreeViewTables.NodoPadreChanged
            ' When the tree gets a new root, the selected table is resolved again by Identifier so
            ' the selection refers to an instance from the current model.
            If TreeViewTables.NodoPadre IsNot Nothing AndAlso SelectedItem IsNot Nothing Then
                Dim table = DataModel.FindTable(SelectedItem.Identifier)
                SetSelectedItemAndReaplyDiagramSelection(table)
            End If
        End Sub
        ''' <summary>
        ''' A double-click in the dependent tables list moves the whole diagram to that table, the
        ''' same way as in the main tree.
        ''' </summary>
        Private Sub OnTreeViewDependantTablesMouseDoubleClick(sender As Object, e As MouseButtonEventArgs) Handles TreeViewDependantTables.MouseDoubleClick
            If TypeOf e.OriginalSource Is DependencyObject Then
                Dim node = CType(e.OriginalSource, DependencyObject).VisualTreeAncestor(Of NodeTableModelEtl)
                If node IsNot Nothing Then SetSelectedItemAndReaplyDiagramSelection(node.Table)
            End If
        End Sub
        Private Sub DiagramView_NodeDoubleClicked(sender As Object, e As MindFusion.Diagramming.Wpf.NodeEventArgs) Handles DiagramView.NodeDoubleClicked
            ' Double-clicking the root does nothing; double-clicking another table node makes that
            ' table the new root.
            If e.Node IsNot RootNode AndAlso TypeOf (e.Node) Is DiagramNodeTableModel Then
                Dim node = CType(e.Node, DiagramNodeTableModel)
                SetSelectedItemAndReaplyDiagramSelection(node.EntityDiagram.Table)
            End If
        End Sub
        Private Sub DiagramView_SelectionChanged(sender As Object, e As DorsaVel.Controls.DiagramView.SelectionChangedEventArgs) Handles DiagramView.SelectionChanged
            ' Only the first selected table node counts; with none selected, SelectedDiagramTable
            ' becomes Nothing and the dependent list is cleared.
            Dim selectedNode = e.CurrentSelection.FirstOrDefaultOfType(Of DiagramNodeTableModel)
            SetValue(SelectedDiagramTableProperty, selectedNode?.EntityDiagram?.Table)
        End Sub
#End Region

    End Class
End Namespace
