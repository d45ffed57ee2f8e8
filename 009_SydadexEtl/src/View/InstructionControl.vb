' Shows an IStatement through a style loaded from a theme resource dictionary, and also exposes
' its first sub-instruction for templates to bind to. Setting Instruction fires
' OnInstructionChanged, which computes FirstSubInstruction. That property can only be written from
' inside the class, so it follows Instruction. Project is passed along for templates and has no
' logic of its own.
Imports Sydadex.Sql
Imports ValmeZo
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls

Namespace Sydadex.Etl.View
Public Class InstructionControl
    Inherits Control

    Public Shared ReadOnly InstructionProperty As DependencyProperty = DependencyProperty.Register(NameOf(Instruction), GetType(IStatement), GetType(InstructionControl), New FrameworkPropertyMetadata(AddressOf OnInstructionChanged))

    Shared Sub New()
        ' The dictionary is loaded once per process, in the shared constructor. The style stored
        ' under the InstructionControl type key becomes the default Style of every instance.
        Dim dic As New ResourceDictionary With {.Source = New Uri("pack://application:,,,/TelviZo;component/View/Themes/DiagramTemplates.xaml", UriKind.Absolute)}
        StyleProperty.OverrideMetadata(GetType(InstructionControl), New FrameworkPropertyMetadata(dic(GetType(InstructionControl))))
    End Sub

    Public Property Instruction As IStatement
        Get
            Return GetValue(InstructionProperty)
        End Get
        Set(ByVal value As IStatement)
            SetValue(InstructionProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' This runs on every Instruction change. A missing Instruction or an empty sub-instruction
    ''' list yields Nothing. A query (SelectStatement, the union of its selects) holding exactly one child is unwrapped to that child,
    ''' only one level deep. With zero or several children the group itself is kept.
    ''' </summary>
    Private Shared Sub OnInstructionChanged(ic As InstructionControl, e As DependencyPropertyChangedEventArgs)
        ' Only the first child of Instruction is examined. For children [SelectStatement{X}, Y]
        ' the result is X, and Y never appears.
        Dim sub0 = ic.Instruction?.SubInstrucciones?.FirstOrDefault
        If sub0?.Type = InstructionType.SelectStatement AndAlso sub0.SubInstrucciones.Count = 1 Then
            sub0 = sub0.SubInstrucciones.Single
        End If
        ic.FirstSubInstruction = sub0
    End Sub

    ''' <summary>
    ''' Registered read-only so bindings can read it, while only the private setter can change it,
    ''' through the key.
    ''' </summary>
    Private Shared ReadOnly FirstSubInstructionPropertyKey As DependencyPropertyKey = DependencyProperty.RegisterReadOnly(NameOf(FirstSubInstruction), GetType(IStatement), GetType(InstructionControl), New FrameworkPropertyMetadata)
    Public Shared ReadOnly FirstSubInstructionProperty As DependencyProperty = FirstSubInstructionPropertyKey.DependencyProperty
    Public Property FirstSubInstruction As IStatement
        Get
            Return GetValue(FirstSubInstructionProperty)
        End Get
        Private Set(ByVal value As IStatement)
            SetValue(FirstSubInstructionPropertyKey, value)
        End Set
    End Property

    Public Shared ReadOnly ProjectProperty As DependencyProperty = DependencyProperty.Register(NameOf(Project), GetType(Proyecto), GetType(InstructionControl))
    Public Property Project As Proyecto
        Get
            Return GetValue(ProjectProperty)
        End Get
        Set(value As Proyecto)
            SetValue(ProjectProperty, value)
        End Set
    End Property

End Class
End Namespace
