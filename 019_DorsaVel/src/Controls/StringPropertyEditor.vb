' Provides CommonPropertyTypesEditor, a generic base for editing simple property types in place.
' In edit mode the display view is swapped for a value editor loaded once from a XAML resource
' dictionary, and ending edit mode either commits the editor's value or reloads it from the
' property. Double-click and Edit open the generic value panel. The String, Uri and ValueType
' editors reuse the base unchanged; the Boolean editor turns off in-place editing and toggles on
' double-click instead.
Imports System.Windows
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql

Namespace Controls

    Public MustInherit Class CommonPropertyTypesEditor(Of T)
        Inherits PropertyEditor(Of T)

        Public Sub New(obj As Object)
            MyBase.New(obj)
        End Sub

        Public Sub New(obj As Object, node As InstanceNode)
            MyBase.New(obj, node)
        End Sub

        Public Sub New(prop As Reflection.PropertyInfo, obj As Object, node As InstanceNode)
            MyBase.New(prop, obj, node)
        End Sub

        Friend Overrides Sub EndEditMode(acceptChanges As Boolean)
            ' Only acts while in edit mode; otherwise it just forwards to the base.
            If IsInEditMode Then
                If acceptChanges Then
                    SetValue(Me._EditView.Value)
                Else
                    ' Reverting copies the stored value back into the editor, so the next edit
                    ' starts from the property rather than from the abandoned input.
                    Me._EditView.Value = Me.GetValue()
                End If
            End If
            MyBase.EndEditMode(acceptChanges)
        End Sub

        ''' <summary>
        ''' Lazily creates the inline editor once per instance and caches it in _EditView. Later
        ''' calls return the same control, so the LostFocus handler is attached only once.
        ''' DataContext is set to this editor so template bindings resolve against it, and
        ''' ApplyTemplate builds the visual tree before the control is returned.
        ''' </summary>
        Private Function GetEditor() As ValueEditor
            If (Me._EditView Is Nothing) Then
                Dim  resourcesDir As New ResourceDictionary With {
                        .Source = New Uri($"pack://application:,,,/DorsaVel;component/Controls/PropertyEditors/CommonPropertyTypesViews.xaml", UriKind.Absolute)
                    }

                ' The key must exist in that XAML and resolve to a ValueEditor, or this assignment
                ' fails.
                Me._EditView = resourcesDir("propertyEditModeView")
                AddHandler _EditView.LostFocus, AddressOf Me.OnEditorLostFocus
                _EditView.DataContext = Me
                _EditView.ApplyTemplate()
            End If
            Return Me._EditView
        End Function

        Protected Overrides Function GetDisplayView() As FrameworkElement
            ' Chooses the view by mode: the cached inline editor while editing, otherwise the base
            ' display view.
            If IsInEditMode Then
                Return Me.GetEditor()
            Else
                Return MyBase.GetDisplayView()
            End If
        End Function

        Public Overrides Function AllowEditMode() As Object
            ' Enables in-place editing for every derived type unless a derived type overrides
            ' this, as BooleanPropertyEditor does.
            Return True
        End Function

        Public Overrides Function ShowEditor(t As Type) As Object
            ' Passes the property name, or Nothing when the editor was built without a
            ' PropertyInfo.
            Return Paneles.PanelEditValue.Show(t, Value, [Property]?.Name)
        End Function

        Public Overrides Sub OnDoubleClick()
            Me.EditValue()
        End Sub

        Public Overrides Function Commands() As IEnumerable(Of Comando)
            Return {EditCommand, ClearCommand}
        End Function

    End Class

    Public Class StringPropertyEditor
        Inherits CommonPropertyTypesEditor(Of String)

        Public Sub New(obj As Object)
            MyBase.New(obj)
        End Sub

        Public Sub New(obj As Object, node As InstanceNode)
            MyBase.New(obj, node)
        End Sub

        Public Sub New(prop As Reflection.PropertyInfo, obj As Object, node As InstanceNode)
            MyBase.New(prop, obj, node)
        End Sub

    End Class

    Public Class UriPropertyEditor
        Inherits CommonPropertyTypesEditor(Of Uri)

        Public Sub New(obj As Object)
            MyBase.New(obj)
        End Sub

        Public Sub New(obj As Object, node As InstanceNode)
            MyBase.New(obj, node)
        End Sub

        Public Sub New(prop As Reflection.PropertyInfo, obj As Object, node As InstanceNode)
            MyBase.New(prop, obj, node)
        End Sub

    End Class

    Public Class ValueTypePropertyEditor
        Inherits CommonPropertyTypesEditor(Of ValueType)

        Public Sub New(obj As Object)
            MyBase.New(obj)
        End Sub

        Public Sub New(obj As Object, node As InstanceNode)
            MyBase.New(obj, node)
        End Sub

        Public Sub New(prop As Reflection.PropertyInfo, obj As Object, node As InstanceNode)
            MyBase.New(prop, obj, node)
        End Sub

    End Class

    Public Class BooleanPropertyEditor
        Inherits CommonPropertyTypesEditor(Of Boolean)

        Public Sub New(obj As Object)
            MyBase.New(obj)
        End Sub

        Public Sub New(obj As Object, node As InstanceNode)
            MyBase.New(obj, node)
        End Sub

        Public Sub New(prop As Reflection.PropertyInfo, obj As Object, node As InstanceNode)
            MyBase.New(prop, obj, node)
        End Sub

        ''' <summary>
        ''' Booleans are not edited in place; double-click flips the value instead, so True becomes
        ''' False and False becomes True.
        ''' </summary>
        Public Overrides Function AllowEditMode() As Object
            Return False
        End Function

        Public Overrides Sub OnDoubleClick()
            SetValue(Not Value)
        End Sub

        Public Overrides Function DisplayText() As String
            ' Text comes from CronoSerialize rather than from Boolean.ToString.
            Return Value.CronoSerialize()
        End Function

    End Class

End Namespace
