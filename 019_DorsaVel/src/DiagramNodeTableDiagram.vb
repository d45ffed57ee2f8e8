' Represents one table of a table diagram as a MindFusion diagram node, colored by whether it is
' the root, a duplicated table or an ordinary child. Children are created lazily in CargarHijos
' from the wrapped DiagramNode's items. Each child is built through ChildrenBuilder, added to the
' owning diagram, and then linked from this node by an arrow tagged with its join. Dragging a node
' starts a drag-drop carrying its text and its DiagramNode.
Imports System.Windows
Imports Crono.Extensibilidad
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql

Public Class DiagramNodeTableDiagram
    Inherits MindFusionNodeBase

    ''' <summary>
    ''' Replaceable child factory; a subclass can assign a builder that returns a derived node type,
    ''' which then carries through the expanded tree.
    ''' </summary>
    Protected ChildrenBuilder As Func(Of DiagramNode, DiagramNodeTableDiagram) = Function(child) New DiagramNodeTableDiagram(child)

    Private ReadOnly DiagramNode As DiagramNode

    Public Sub New(diagramNode As DiagramNode)
        Me.DiagramNode = diagramNode
        ' Root takes precedence over duplicated when both flags are set.
        If diagramNode.IsRootNode Then
            Brush = RootBrush
        ElseIf diagramNode.IsDuplicated Then
            Brush = RepeatedChildBrush
        Else
            Brush = ChildBrush
        End If
        Text = diagramNode.TableIdentifier.ToString
        ' A node is expandable only when it has items, so leaf tables offer no expansion.
        Expandable = diagramNode.Items.IsNotNullOrEmpty
    End Sub

    Public Sub New(tableDiagram As ITableDiagram)
        ' Wraps the table diagram in a new DiagramNode with Nothing as the second argument and
        ' builds the node from that.
        Me.New(New DiagramNode(tableDiagram, Nothing))
    End Sub

    Public Overrides Sub CargarHijos()
        For Each subNode In DiagramNode.Items
            ' NewSubNode adds the child to the diagram before the link to it is created here.
            Dim childNode = NewSubNode(subNode)
            CreateLinkWith(childNode, subNode.ParentJoin)
        Next
    End Sub

    Private Function NewSubNode(subDiagram As DiagramNode) As DiagramNodeTableDiagram
        Dim subNodo = ChildrenBuilder(subDiagram)
        Diagram.AddNodo(subNodo)
        Return subNodo
    End Function

    Private Function CreateLinkWith(subNodo As DiagramNodeTableDiagram, join As IJoinDiagram) As MindFusion.Diagramming.Wpf.DiagramLink
        Dim edge = Me.Diagram.Factory.CreateDiagramLink(Me, subNodo)
        ' The join is kept in Tag so it can be recovered from the link later.
        edge.Tag = join
        edge.Dynamic = True
        edge.RetainForm = True
        edge.HeadShape = MindFusion.Diagramming.Wpf.ArrowHeads.Triangle
        ' Nullable joins are drawn dashed; every link is otherwise bold, lime green and
        ' triangle-headed.
        If join.IsNullable Then
            edge.SetIsDashed(True)
        End If
        edge.SetLinkWeight(System.Windows.FontWeights.Bold)
        edge.SetBrush(System.Windows.Media.Brushes.LimeGreen)
        Return edge
    End Function

    Public Overrides Sub OnNodoPreviewMouseMove(e As System.Windows.Input.MouseEventArgs)
        If Me.DragDropHelper.CanDoDragDrop(e) Then
            ' The drag carries the node's text as plain text and the DiagramNode itself under its
            ' type's format.
            Me.DragDropHelper.DoDragDrop(DataFormats.Text, Me.Text, GetType(DiagramNode), Me.DiagramNode)
        End If
    End Sub

End Class
