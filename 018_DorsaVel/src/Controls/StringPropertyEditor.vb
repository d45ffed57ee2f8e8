Imports System.Reflection
Imports System.Windows
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Namespace Controls

''' <summary>
''' Shared base for simple types edited inline. In edit mode the display view is replaced by a
''' ValueEditor loaded from a XAML resource dictionary. That editor is created on first use and kept
''' in _EditView. Leaving edit mode either commits the editor's value to the property or resets the
''' editor to the property's value. The String, Uri and ValueType subclasses only fix the type. The
''' Boolean subclass turns off edit mode and toggles the value on double-click.
''' </summary>
Public MustInherit Class CommonPropertyTypesEditor(Of T)
    Inherits PropertyEditor(Of T)

    Public Sub New(obj As Object)
        MyBase.New(obj)
    End Sub
    Public Sub New(obj As Object, node As InstanceNode)
        MyBase.New(obj, node)
    End Sub
    Public Sub New(prop As PropertyInfo, obj As Object, node As InstanceNode)
        MyBase.New(prop, obj, node)
    End Sub

    Friend Overrides Sub EndEditMode(acceptChanges As Boolean)
        ' Acts only while in edit mode. A cancel pushes the stored value back into the cached
        ' editor, so the next edit starts from it.
        If IsInEditMode Then
            If acceptChanges Then
                SetValue(_EditView.Value)
            Else
                _EditView.Value = GetValue()
            End If
        End If
        MyBase.EndEditMode(acceptChanges)
    End Sub

    Private Function GetEditor() As ValueEditor
        ' Later calls reuse the same instance, so the LostFocus handler is attached only once.
        If _EditView Is Nothing Then
            Dim propertyEditModeViewDictionary As New ResourceDictionary() With {
                .Source = New Uri("pack://application:,,,/DorsaVel;component/Controls/PropertyEditors/CommonPropertyTypesViews.xaml", UriKind.Absolute)
            }
            _EditView = propertyEditModeViewDictionary("propertyEditModeView")
            AddHandler _EditView.LostFocus, AddressOf OnEditorLostFocus
            ' The editor's bindings resolve against this property editor.
            _EditView.DataContext = Me
            ' Applying the template now builds the editor's visual parts before it is first
            ' displayed.
            _EditView.ApplyTemplate()
        End If
        Return _EditView
    End Function
    Protected Overrides Function GetDisplayView() As FrameworkElement
        If IsInEditMode Then
            Return GetEditor()
        Else
            Return MyBase.GetDisplayView()
        End If
    End Function

    Public Overrides Function AllowEditMode() As Object
        Return True
    End Function

    Public Overrides Function ShowEditor(t As Type) As Object
        Return Paneles.PanelEditValue.Show(t, Value, [Property]?.Name)
    End Function

    Public Overrides Sub OnDoubleClick()
        EditValue()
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
    Public Sub New(prop As PropertyInfo, obj As Object, node As InstanceNode)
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
    Public Sub New(prop As PropertyInfo, obj As Object, node As InstanceNode)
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
    Public Sub New(prop As PropertyInfo, obj As Object, node As InstanceNode)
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

    Public Sub New(prop As PropertyInfo, obj As Object, node As InstanceNode)
        MyBase.New(prop, obj, node)
    End Sub

    ''' <summary>
    ''' Booleans have no inline editor; they change through double-click or the panel instead.
    ''' </summary>
    Public Overrides Function AllowEditMode() As Object
        Return False
    End Function

    Public Overrides Sub OnDoubleClick()
        ' Each double-click flips the stored value.
        SetValue(Not Value)
    End Sub

    Public Overrides Function DisplayText() As String
        ' The text comes from CronoSerialize, not from the default Boolean string.
        Return Value.CronoSerialize()
    End Function
End Class

End Namespace
