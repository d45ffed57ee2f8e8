' Edits an EngineAction property. The new command asks the user for a job type, builds an instance
' of it and stores it as the value. The command is enabled only while the property has no value.
' Every value change refreshes its enabled state, so clearing the value re-enables it. The display
' text is the stored object's type name, taken through SDLOrName.
Imports System.Reflection
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql

Namespace Controls

Public Class EngineActionPropertyEditor
    Inherits PropertyEditor(Of EngineAction)
    Public NewCommand As Comando


    Public Sub New(obj As Object)
        MyBase.New(obj)
        ' Each constructor builds the command after the base constructor runs, so GetValue in the
        ' predicate is evaluated against an initialized editor.
        NewCommand = New Comando(literals._New, Sub(x) NewAction(), Function(x) GetValue() Is Nothing)
    End Sub

    Public Sub New(obj As Object, node As InstanceNode)
        MyBase.New(obj, node)
        NewCommand = New Comando(literals._New, Sub(x) NewAction(), Function(x) GetValue() Is Nothing)
    End Sub

    Public Sub New(prop As PropertyInfo, obj As Object, node As InstanceNode)
        MyBase.New(prop, obj, node)
        NewCommand = New Comando(literals._New, Sub(x) NewAction(), Function(x) GetValue() Is Nothing)
    End Sub

    Public Overrides Function ShowEditor(t As Type) As Object
        Return Paneles.PanelEditValue.Show(t, Value, [Property]?.Name)
    End Function

    Private Sub NewAction()
        Dim t = Paneles.PanelNewJob.SelectJobType()
        ' A Nothing result from the selection panel leaves the current value untouched.
        If t IsNot Nothing Then
            ' The chosen type is instantiated through its constructor, and the new instance
            ' replaces the Nothing value.
            SetValue(t.InvokeConstructor())
        End If
    End Sub

    Public Overrides Function Commands() As IEnumerable(Of Comando)
        Return {NewCommand, ClearCommand}
    End Function

    Protected Overrides Sub RaiseValueChanged()
        MyBase.RaiseValueChanged()
        ' Without this refresh the new command would keep the enabled state from before the
        ' change, for example staying disabled after the clear command runs.
        NewCommand.RaiseCanExecuteChanged()
    End Sub

    ''' <summary>
    ''' Overridden empty, so a double-click does nothing for this editor.
    ''' </summary>
    Public Overrides Sub OnDoubleClick()
    End Sub

    Public Overrides Function DisplayText() As String
        Dim v As Object = GetValue()
        If v Is Nothing Then Return Nothing
        Return v.GetType.SDLOrName
    End Function

End Class

End Namespace
