''' <summary>
''' The diagram of a query (SqlDiagram): its first node (CreateFirstNode), expanded, built again whenever SqlDiagram
''' changes or BuildDiagram is called, once CanBuildDiagram.
''' </summary>
Public Class SqlDiagramView
    Inherits Controls.DiagramView

    ''' <summary>
    ''' Changing SqlDiagram calls BuildDiagram through this callback, so a new diagram replaces the
    ''' shown one at once; setting the same value again raises no callback, and BuildDiagram must be
    ''' called directly to rebuild.
    ''' </summary>
    Public Shared ReadOnly SqlDiagramProperty As DependencyProperty = DependencyProperty.Register(NameOf(SqlDiagram), GetType(Sydadex.Sql.IDiagram), GetType(SqlDiagramView),
        New FrameworkPropertyMetadata(Nothing, Sub(d, e) DirectCast(d, SqlDiagramView).BuildDiagram()))

    Public Property SqlDiagram As Sydadex.Sql.IDiagram
        Get
            Return GetValue(SqlDiagramProperty)
        End Get
        Set(value As Sydadex.Sql.IDiagram)
            SetValue(SqlDiagramProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Nodes and links are cleared before the check, so when CanBuildDiagram is False the view is
    ''' refreshed empty instead of keeping the previous diagram.
    ''' </summary>
    Public Sub BuildDiagram()
        Nodes.Clear()
        Links.Clear()
        If Not CanBuildDiagram() Then
            UpdateDiagramView()
            Return
        End If
        Dim first = CreateFirstNode()
        AddNodo(first)
        first.Expandir()
        UpdateDiagramView()
    End Sub

    ''' <summary>
    ''' Subclasses can add their own conditions; the base needs only a diagram.
    ''' </summary>
    Protected Overridable Function CanBuildDiagram() As Boolean
        Return SqlDiagram IsNot Nothing
    End Function

    Protected Overridable Function CreateFirstNode() As DiagramNodeBase
        Return New DiagramNodeBase(SqlDiagram)
    End Function

End Class
