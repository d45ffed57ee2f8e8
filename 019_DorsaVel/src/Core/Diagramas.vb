Imports System.Windows.Input
Imports System.Windows.Media
Imports MindFusion.Diagramming.Wpf

''' <summary>
''' A node of a <see cref="Controls.DiagramView"/>: its text and color, and its children, which it
''' adds to the diagram (<see cref="CargarHijos"/>) the first time it is expanded.
''' </summary>
Public Class MindFusionNodeBase
    Inherits ShapeNode

    Public Shared ReadOnly RootBrush As Brush = Brushes.LightSkyBlue
    Public Shared ReadOnly ChildBrush As Brush = Brushes.White
    Public Shared ReadOnly RepeatedChildBrush As Brush = Brushes.LightGray

    Private HijosCargados As Boolean

    Public Sub New()
        DragDropHelper = New DragDropHelper(Me)
        AddHandler PreviewMouseMove, Sub(s, e) OnNodoPreviewMouseMove(e)
    End Sub

    Public ReadOnly Property DragDropHelper As DragDropHelper

    ''' <summary>
    ''' The diagram view the node is in.
    ''' </summary>
    Public Shadows Property Diagram As Controls.DiagramView
        Get
            Return TryCast(MyBase.Diagram, Controls.DiagramView)
        End Get
        Set(value As Controls.DiagramView)
            MyBase.Diagram = value
        End Set
    End Property

    Public Property Text As String
    Public Property Brush As Brush
    ''' <summary>
    ''' The node has children to show.
    ''' </summary>
    Public Property Expandable As Boolean

    ''' <summary>
    ''' Shows the children (once).
    ''' </summary>
    Public Sub Expandir()
        If Not Expandable OrElse HijosCargados Then Return
        HijosCargados = True
        CargarHijos()
        Diagram?.UpdateDiagramView()
    End Sub

    ''' <summary>
    ''' Adds the nodes of the children to the diagram, linked to this one.
    ''' </summary>
    Public Overridable Sub CargarHijos()
    End Sub

    Public Overridable Sub OnNodoPreviewMouseMove(e As MouseEventArgs)
    End Sub

End Class

''' <summary>
''' How the links of the diagrams are drawn: dashed, their weight and color.
''' </summary>
Public Module ExtensionesDeDiagramLink

    Public ReadOnly IsDashedProperty As DependencyProperty = DependencyProperty.RegisterAttached("IsDashed", GetType(Boolean), GetType(ExtensionesDeDiagramLink))
    Public ReadOnly LinkWeightProperty As DependencyProperty = DependencyProperty.RegisterAttached("LinkWeight", GetType(FontWeight), GetType(ExtensionesDeDiagramLink), New PropertyMetadata(FontWeights.Normal))
    Public ReadOnly BrushProperty As DependencyProperty = DependencyProperty.RegisterAttached("Brush", GetType(Brush), GetType(ExtensionesDeDiagramLink))

    <Runtime.CompilerServices.Extension>
    Public Sub SetIsDashed(link As DiagramLink, value As Boolean)
        link.SetValue(IsDashedProperty, value)
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Sub SetLinkWeight(link As DiagramLink, value As FontWeight)
        link.SetValue(LinkWeightProperty, value)
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Sub SetBrush(link As DiagramLink, value As Brush)
        link.SetValue(BrushProperty, value)
    End Sub

End Module

Namespace Controls

    ''' <summary>
    ''' A diagram of <see cref="MindFusionNodeBase"/>: double-clicking a node expands it, and a change
    ''' of the selected items raises <see cref="SelectionChanged"/>.
    ''' </summary>
    Public Class DiagramView
        Inherits Diagram

        Public Class SelectionChangedEventArgs
            Inherits EventArgs
            Public Sub New(currentSelection As IEnumerable(Of DiagramItem))
                Me.CurrentSelection = currentSelection
            End Sub
            Public ReadOnly Property CurrentSelection As IEnumerable(Of DiagramItem)
        End Class

        Public Event SelectionChanged As EventHandler(Of SelectionChangedEventArgs)
        ''' <summary>
        ''' The nodes or links were added or changed: the view lays them out again.
        ''' </summary>
        Public Event DiagramUpdated As EventHandler

        Public Sub New()
            AddHandler SelectedItems.CollectionChanged, Sub() RaiseEvent SelectionChanged(Me, New SelectionChangedEventArgs(SelectedItems.ToList))
            AddHandler NodeDoubleClicked, Sub(s, e) TryCast(e.Node, MindFusionNodeBase)?.Expandir()
        End Sub

        Public Sub AddNodo(nodo As MindFusionNodeBase)
            nodo.Diagram = Me
            Nodes.Add(nodo)
        End Sub

        Public Sub UpdateDiagramView()
            RaiseEvent DiagramUpdated(Me, EventArgs.Empty)
            InvalidateVisual()
        End Sub

    End Class

    ''' <summary>
    ''' The dock layout manager of the sheets: it tells when a drag of a panel ended.
    ''' </summary>
    Public Class DockLayoutManagerEx
        Inherits DevExpress.Xpf.Docking.DockLayoutManager

        Public Event DockOperationFinished As EventHandler

        Public Sub OnDockOperationFinished()
            RaiseEvent DockOperationFinished(Me, EventArgs.Empty)
        End Sub

    End Class

End Namespace
