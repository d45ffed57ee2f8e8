Imports MindFusion.Diagramming.Wpf

''' <summary>
''' The node of a table of a query's diagram (Sql.IDiagram: the table and the paths of joins that leave it). Expanding it
''' adds the nodes of the tables its joins reach (made by ConstructorHijos), linked by arrows; the context menu of each
''' link holds LinkCommands of its join.
''' </summary>
Public Class DiagramNodeBase
    Inherits MindFusionNodeBase

    Public Sub New(diagram As Sydadex.Sql.IDiagram)
        SqlDiagram = diagram
        ConstructorHijos = Function(d) New DiagramNodeBase(d)
        Text = diagram?.Table?.TableName
        If Not String.IsNullOrEmpty(diagram?.Table?.TableAlias) AndAlso diagram.Table.TableAlias <> diagram.Table.TableName Then Text = $"{diagram.Table.TableName} {diagram.Table.TableAlias}"
        Brush = If(If(diagram?.DistanceFromCenter, 0) = 0, RootBrush, ChildBrush)
        Expandable = If(diagram?.Paths.IsNotNullOrEmpty, False)
    End Sub

    Public ReadOnly Property SqlDiagram As Sydadex.Sql.IDiagram

    ''' <summary>
    ''' Makes the node of a path of this one.
    ''' </summary>
    Public Property ConstructorHijos As Func(Of Sydadex.Sql.IDiagram, DiagramNodeBase)

    Public Overrides Sub CargarHijos()
        For Each path In SqlDiagram.Paths.EmptyIfNull
            Dim child = ConstructorHijos(path)
            Diagram.AddNodo(child)
            Dim link = Diagram.Factory.CreateDiagramLink(Me, child)
            link.Tag = path.Join
            link.HeadShape = ArrowHeads.Triangle
            Dim join = TryCast(path.Join, JoinBase)
            Dim commands = LinkCommands(link, join)?.ToList
            If commands.IsNotNullOrEmpty Then DevExpress.Xpf.Bars.BarManager.SetDXContextMenu(link, DXFunctions.CrearPopUpMenu(commands))
        Next
    End Sub

    ''' <summary>
    ''' The commands of the link to a child node (none here).
    ''' </summary>
    Protected Overridable Function LinkCommands(link As DiagramLink, join As JoinBase) As IEnumerable(Of Comando)
        Return {}
    End Function

End Class
