Imports MindFusion.Diagramming.Wpf

''' <summary>
''' The node of a table of a data model's diagram (an EntityDiagram: the table and the tables its joins reach).
''' Expanding it adds the nodes of those tables (made by ChildrenBuilder), linked by arrows (dashed for a nullable
''' join); dragging it carries the table.
''' </summary>
Public Class DiagramNodeTableModel
    Inherits MindFusionNodeBase

    ''' <summary>
    ''' Makes the nodes of the children; subclasses set it to build their own node type.
    ''' </summary>
    Protected ChildrenBuilder As Func(Of EntityDiagram, DiagramNodeTableModel) = Function(child) New DiagramNodeTableModel(child)

    Public Sub New(entityDiagram As EntityDiagram)
        Me.EntityDiagram = entityDiagram
        If entityDiagram.IsRootNode Then
            Brush = RootBrush
        ElseIf entityDiagram.IsDuplicated Then
            Brush = RepeatedChildBrush
        Else
            Brush = ChildBrush
        End If
        Text = entityDiagram.TableIdentifier?.ToString
        Expandable = entityDiagram.Items.IsNotNullOrEmpty
    End Sub

    Public ReadOnly Property EntityDiagram As EntityDiagram

    ''' <summary>
    ''' The data model the diagram is of.
    ''' </summary>
    Public ReadOnly Property DataModel As IDataModel
        Get
            Return EntityDiagram.RootNode.Model
        End Get
    End Property

    ''' <summary>
    ''' The diagram view the node is in.
    ''' </summary>
    Public ReadOnly Property DiagramView As Controls.DiagramView
        Get
            Return Diagram
        End Get
    End Property

    Public Overrides Sub CargarHijos()
        For Each child In EntityDiagram.Items.EmptyIfNull
            Dim node = ChildrenBuilder(child)
            Diagram.AddNodo(node)
            Dim link = Diagram.Factory.CreateDiagramLink(Me, node)
            link.Tag = child.ParentJoin
            link.Dynamic = True
            link.RetainForm = True
            link.HeadShape = ArrowHeads.Triangle
            If child.IsJoinNullable Then link.SetIsDashed(True)
            link.SetLinkWeight(FontWeights.Bold)
            link.SetBrush(Media.Brushes.LimeGreen)
        Next
    End Sub

    Public Overrides Sub OnNodoPreviewMouseMove(e As Input.MouseEventArgs)
        If DragDropHelper.CanDoDragDrop(e) Then
            DragDropHelper.DoDragDrop(DataFormats.Text, Text, GetType(ITableModel), EntityDiagram.Table)
        End If
    End Sub

End Class
