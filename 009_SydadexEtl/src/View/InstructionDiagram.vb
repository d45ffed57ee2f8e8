' Diagram view of a project. Every change of Project rebuilds the diagram, building requires a
' project to be set, and the first node is a properties node made from the project and SqlDiagram.
Imports System.ComponentModel
Imports System.Windows
Imports ValmeZo
Imports DorsaVel
Imports DorsaVel.Controls

Namespace Sydadex.Etl.View
Public Class InstructionDiagram
    Inherits SqlDiagramView
    Public Shared ReadOnly ProjectProperty As DependencyProperty = DependencyProperty.Register(NameOf(Project), GetType(Proyecto), GetType(InstructionDiagram), New FrameworkPropertyMetadata(AddressOf OnProjectChanged))
    Public Property Project As Proyecto
        Get
            Return GetValue(ProjectProperty)
        End Get
        Set(value As Proyecto)
            SetValue(ProjectProperty, value)
        End Set
    End Property

    Private Shared Sub OnProjectChanged(dv As SqlDiagramView, e As DependencyPropertyChangedEventArgs)
        dv.BuildDiagram()
    End Sub

    ''' <summary>
    ''' Keeps the base conditions and also requires a project, since CreateFirstNode passes it to
    ''' the first node.
    ''' </summary>
    Protected Overrides Function CanBuildDiagram() As Boolean
        Return MyBase.CanBuildDiagram AndAlso Project IsNot Nothing
    End Function

    Protected Overrides Function CreateFirstNode() As DiagramNodeBase
        Return New DiagramNodeProperties(Project, SqlDiagram)
    End Function

End Class

End Namespace
