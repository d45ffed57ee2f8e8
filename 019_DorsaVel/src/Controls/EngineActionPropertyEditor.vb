' Edits an EngineAction property. A new action is created by picking a job type in PanelNewJob and
' invoking that type's constructor, which is allowed only while the property is empty. ShowEditor
' opens the generic edit panel for the value, typed and named after the property. Double-click
' does nothing, and the New command's enabled state is refreshed on every value change.
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports DorsaVel.Paneles

Namespace Controls

    Public Class EngineActionPropertyEditor
        Inherits PropertyEditor(Of EngineAction)

        Public Sub New(obj As Object)
            MyBase.New(obj)
        End Sub

        Public Sub New(obj As Object, node As InstanceNode)
            MyBase.New(obj, node)
        End Sub

        Public Sub New(prop As Reflection.PropertyInfo, obj As Object, node As InstanceNode)
            MyBase.New(prop, obj, node)
        End Sub

        Public Overrides Function ShowEditor(t As Type) As Object
            Return PanelEditValue.Show(t, Value, [Property]?.Name)
        End Function

        Private Sub NewAction()
            Dim tipoDeTarea = PanelNewJob.SelectJobType()
            ' A cancelled job-type picker returns Nothing, and the current value is then left
            ' untouched.
            If tipoDeTarea IsNot Nothing Then
                SetValue(tipoDeTarea.InvokeConstructor)
            End If
        End Sub

        ''' <summary>
        ''' CanExecute checks GetValue() Is Nothing, so New is disabled once an action exists and
        ''' Clear must be used first.
        ''' </summary>
        Private NewCommand As New Comando(Literals._New, Sub() NewAction(), Function() GetValue() Is Nothing)

        Public Overrides Function Commands() As IEnumerable(Of Comando)
            Return {NewCommand, ClearCommand}
        End Function

        ''' <summary>
        ''' Without RaiseCanExecuteChanged here, the New command would keep a stale enabled state
        ''' after a value is set or cleared.
        ''' </summary>
        Protected Overrides Sub RaiseValueChanged()
            MyBase.RaiseValueChanged()
            NewCommand.RaiseCanExecuteChanged()
        End Sub

        ''' <summary>
        ''' Empty override: double-clicking an action property starts no edit.
        ''' </summary>
        Public Overrides Sub OnDoubleClick()
        End Sub

        Public Overrides Function DisplayText() As String
            Dim obj = GetValue
            If obj Is Nothing Then
                Return Nothing
            End If
            ' The text comes from the action's runtime type through SDLOrName, not from its
            ' contents.
            Return obj.GetType.SDLOrName()
        End Function

    End Class

End Namespace
