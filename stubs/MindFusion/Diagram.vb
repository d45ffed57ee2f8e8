' Compile-only stand-in for the MindFusion diagram control, written from the callers (the programs' code and XAML); not the vendor's code.
' A diagram of nodes joined by links; its Factory creates links between two nodes.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls

Namespace MindFusion.Diagramming.Wpf

    ''' <summary>Something drawn on a diagram.</summary>
    Public Class DiagramItem
        Inherits FrameworkElement

        Public Property Diagram As Diagram
    End Class

    ''' <summary>A node drawn as a shape.</summary>
    Public Class ShapeNode
        Inherits DiagramItem
    End Class

    ''' <summary>The shape drawn at an end of a link.</summary>
    Public Class Shape
        Public Sub New(name As String)
            Me.Name = name
        End Sub

        Public ReadOnly Property Name As String
    End Class

    Public NotInheritable Class ArrowHeads
        Private Sub New()
        End Sub

        Public Shared ReadOnly Property None As New Shape("None")
        Public Shared ReadOnly Property Triangle As New Shape("Triangle")
    End Class

    ''' <summary>A link from an origin node to a destination node.</summary>
    Public Class DiagramLink
        Inherits DiagramItem

        Public Sub New(origin As ShapeNode, destination As ShapeNode)
            Me.Origin = origin
            Me.Destination = destination
        End Sub

        Public ReadOnly Property Origin As ShapeNode
        Public ReadOnly Property Destination As ShapeNode
        ''' <summary>Whether the link follows its nodes when they move.</summary>
        Public Property Dynamic As Boolean
        ''' <summary>Whether the link keeps its form when its nodes move.</summary>
        Public Property RetainForm As Boolean
        Public Property HeadShape As Shape = ArrowHeads.None
    End Class

    Public Class NodeEventArgs
        Inherits EventArgs

        Public Sub New(node As ShapeNode)
            Me.Node = node
        End Sub

        Public ReadOnly Property Node As ShapeNode
    End Class

    Public Delegate Sub NodeEventHandler(sender As Object, e As NodeEventArgs)

    ''' <summary>Creates the items of a diagram and adds them to it.</summary>
    Public Class Factory
        Private ReadOnly Diagram As Diagram

        Public Sub New(diagram As Diagram)
            Me.Diagram = diagram
        End Sub

        Public Function CreateDiagramLink(origin As ShapeNode, destination As ShapeNode) As DiagramLink
            Dim link As New DiagramLink(origin, destination) With {.Diagram = Diagram}
            Diagram.Links.Add(link)
            Return link
        End Function
    End Class

    Public Class Diagram
        Inherits Control

        Public Sub New()
            Factory = New Factory(Me)
        End Sub

        Public ReadOnly Property Factory As Factory
        Public ReadOnly Property Nodes As New ObservableCollection(Of ShapeNode)
        Public ReadOnly Property Links As New ObservableCollection(Of DiagramLink)
        Public ReadOnly Property SelectedItems As New ObservableCollection(Of DiagramItem)

        Public Event NodeDoubleClicked As NodeEventHandler
    End Class

End Namespace
