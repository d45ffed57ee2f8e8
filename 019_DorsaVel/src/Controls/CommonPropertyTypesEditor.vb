' Property editors for a property grid, one per property type. A generic base serves strings,
' Uris, value types, Booleans and enums: while in edit mode it swaps the display view for an
' inline editor loaded from a XAML resource dictionary. The other editors, for data sources,
' cultures, directories, files and engine actions, change the value through dialogs, panels or
' commands. Each class fixes the type argument of PropertyEditor(Of T) and passes its three
' constructors straight to the base. In inline editing, GetDisplayView hands out the editor that
' GetEditor creates once, and EndEditMode either copies the editor's Value into the property or
' resets the editor from it.
Imports System.Windows
Imports System.Windows.Controls
Imports ValmeZo
Imports ValmeZo.Language.Literals
Imports DorsaVel.Paneles
Imports Sydadex.Sql


Namespace Controls

''' <summary>
''' Shared base for editors that support inline editing and otherwise open PanelEditValue, with Edit
''' and Clear as their commands.
''' </summary>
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

    ''' <summary>
    ''' Nothing is copied unless IsInEditMode is true. Accepting writes the editor's Value to the
    ''' property; cancelling resets the editor to the current property value, so the next edit
    ''' starts from it. This happens before MyBase.EndEditMode runs.
    ''' </summary>
    Friend Overrides Sub EndEditMode(acceptChanges As Boolean)
        If IsInEditMode Then
            If acceptChanges Then
                SetValue(_EditView.Value)
            Else
                _EditView.Value = GetValue()
            End If
        End If
        MyBase.EndEditMode(acceptChanges)
    End Sub
    ''' <summary>
    ''' Builds the editor only on the first call and caches it in _EditView, so the LostFocus
    ''' handler, DataContext and template are set up once and every later call returns the same
    ''' element.
    ''' </summary>
    Private Function GetEditor() As ValueEditor
        If _EditView Is Nothing Then
            ' The pack URI requires the DorsaVel assembly to contain this dictionary with a
            ' "propertyEditModeView" entry.
            Dim r As New Windows.ResourceDictionary With {
                .Source = New System.Uri("pack://application:,,,/DorsaVel;component/Controls/PropertyEditors/CommonPropertyTypesViews.xaml", System.UriKind.Absolute)
            }
            _EditView = r("propertyEditModeView")
            ' Leaving the inline editor is routed to OnEditorLostFocus.
            AddHandler _EditView.LostFocus, AddressOf OnEditorLostFocus
            ' Bindings inside the editor's template resolve against this property editor.
            _EditView.DataContext = Me
            ' Builds the visual tree now so the editor is complete before it is first displayed.
            _EditView.ApplyTemplate()
        End If
        Return _EditView
    End Function
    ''' <summary>
    ''' The inline editor replaces the base view only while in edit mode.
    ''' </summary>
    Protected Overrides Function GetDisplayView() As FrameworkElement
        If IsInEditMode Then
            Return GetEditor()
        Else
            Return MyBase.GetDisplayView
        End If
    End Function

    ''' <summary>
    ''' True lets these types enter inline edit mode; BooleanPropertyEditor returns False instead.
    ''' </summary>
    Public Overrides Function AllowEditMode() As Object
        Return True
    End Function
    Public Overrides Function ShowEditor(t As Type) As Object
        ' The property name passed is Nothing when no PropertyInfo was given.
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
''' <summary>
''' Boxed values of any value type share this single editor.
''' </summary>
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
    ''' Booleans never enter inline edit mode; double-clicking flips them instead.
    ''' </summary>
    Public Overrides Function AllowEditMode() As Object
        Return False
    End Function
    Public Overrides Sub OnDoubleClick()
        ' Double-clicking a True property sets it to False, and False to True.
        SetValue(Not Value)
    End Sub

    Public Overrides Function DisplayText() As String
        Return Value.CronoSerialize
    End Function
End Class
Public Class ConnectionPropertyEditor
    Inherits PropertyEditor(Of IDataSource)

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
        ' The current data source is offered as the default selection.
        Return PanelDataSource.Select(New PanelDataSourceOptions() With {.DefaultValue = Value})
    End Function

    Public Overrides Function Commands() As IEnumerable(Of Comando)
        Return {EditCommand, ClearCommand}
    End Function

    Public Overrides Sub OnDoubleClick()
        EditValue()
    End Sub

    ''' <summary>
    ''' Shows a fixed label whenever a data source is set; with no value the function ends without a
    ''' Return, giving Nothing, the default String result.
    ''' </summary>
    Public Overrides Function DisplayText() As String
        If Value IsNot Nothing Then Return "DATA SOURCE"
    End Function
End Class
Public Class CultureInfoPropertyEditor
    Inherits PropertyEditor(Of Globalization.CultureInfo)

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
    ''' Cultures have no dialog editor; they change only through the commands below.
    ''' </summary>
    Public Overrides Function ShowEditor(t As Type) As Object
        Return Nothing
    End Function
    Public Overrides Function Commands() As IEnumerable(Of Comando)
        Return {SetInvariantCommand, SetUICommand, ClearCommand}
    End Function

    ''' <summary>
    ''' The label text is formatted once, when the editor is constructed. The UI culture command's
    ''' lambda, however, reads CurrentUICulture when it runs, so the label can lag if that culture
    ''' changes later.
    ''' </summary>
    Private SetInvariantCommand As New Comando(String.Format(SetParameter, Globalization.CultureInfo.InvariantCulture.DisplayName),
                                               Sub() SetValue(Globalization.CultureInfo.InvariantCulture))
    Private SetUICommand As New Comando(String.Format(SetParameter, Globalization.CultureInfo.CurrentUICulture.DisplayName),
                                        Sub() SetValue(Globalization.CultureInfo.CurrentUICulture))
    Public Overrides Function DisplayText() As String
        Return Value?.DisplayName
    End Function
End Class
Public Class DirectoryPropertyEditor
    Inherits PropertyEditor(Of IO.DirectoryInfo)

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
        Dim sfdo = New SelectFolderDialogOptions With {
            .Title = SelectADirectory,
            .InitialDirectory = Value
        }
        ' The dialog is owned by the window of the element that LastNotNull picks from the
        ' application's windows.
        sfdo.CallingWindow = Window.GetWindow(CronoApplication.Current?.Windows.LastNotNull)
        Dim r As IO.DirectoryInfo = SelectFolderDialog.SelectFolder(sfdo)
        ' A cancelled dialog yields Nothing, and then the current directory is returned unchanged.
        Return If(r Is Nothing, Value, r)
    End Function
    Public Overrides Function Commands() As IEnumerable(Of Comando)
        Return {EditCommand, ClearCommand}
    End Function
    Public Overrides Sub OnDoubleClick()
        EditValue()
    End Sub
    Public Overrides Function DisplayText() As String
        Return Value?.FullName
    End Function
End Class
Public Class EngineActionPropertyEditor
    Inherits PropertyEditor(Of Common.EngineAction)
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
    ''' <summary>
    ''' Asks for a job type and sets the property to a new instance built with InvokeConstructor;
    ''' cancelling the selection leaves the value as it was.
    ''' </summary>
    Private Sub NewAction()
        Dim t = PanelNewJob.SelectJobType
        If t IsNot Nothing Then
            SetValue(t.InvokeConstructor)
        End If
    End Sub
    ''' <summary>
    ''' New can execute only while the property has no value, so it adds an action but never
    ''' replaces one.
    ''' </summary>
    Private NewCommand As New Comando(_New, AddressOf NewAction, Function() GetValue() Is Nothing)

    Public Overrides Function Commands() As IEnumerable(Of Comando)
        Return {NewCommand, ClearCommand}
    End Function
    ''' <summary>
    ''' Re-evaluates New after each change, so Clear enables it and setting a value disables it.
    ''' </summary>
    Protected Overrides Sub RaiseValueChanged()
        MyBase.RaiseValueChanged()
        NewCommand.RaiseCanExecuteChanged()
    End Sub

    ''' <summary>
    ''' Double-clicking intentionally does nothing for engine actions.
    ''' </summary>
    Public Overrides Sub OnDoubleClick()
    End Sub

    Public Overrides Function DisplayText() As String
        Dim v = GetValue()
        If v Is Nothing Then Return Nothing
        ' Shows the action's type through SDLOrName rather than any value of the action itself.
        Return v.GetType.SDLOrName
    End Function

End Class
Public Class EnumPropertyEditor
    Inherits CommonPropertyTypesEditor(Of [Enum])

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
    ''' Cycles through the enum's declared values, which needs a non-null Property. With three
    ''' values and the current at index 2, i becomes 3 and wraps to 0. An unlisted value gives
    ''' IndexOf -1, so the first value is chosen.
    ''' </summary>
    Public Overrides Sub OnDoubleClick()
        Dim e = [Property].PropertyType.GetEnumValues
        Dim i = Array.IndexOf(e, Value) + 1
        If e.Length <= i Then i = 0
        SetValue(e(i))
    End Sub
    Public Overrides Function DisplayText() As String
        Dim v = Value?.DescriptionAttribute()
        ' Uses the member's description text when there is one, otherwise its ToString name; both
        ' are Nothing when the value is Nothing.
        Return If(Not v.IsNullOrEmpty, v, Value?.ToString())
    End Function
End Class
Public Class FilePropertyEditor
    Inherits PropertyEditor(Of IO.FileInfo)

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
        ' The dialog opens in the current file's directory, or without an initial directory when
        ' no file is set.
        Dim ofdo = New OpenFileDialogOptions() With {
            .InitialDirectory = Value?.Directory
        }
        Dim sfd = OpenFileDialog.CreateNew(ofdo)
        Dim r = sfd.ShowDialog
        ' Only a confirmed dialog produces a new FileInfo; otherwise the current value is
        ' returned, leaving the property unchanged.
        If r Then
            Return New IO.FileInfo(sfd.FileName)
        Else
            Return Value
        End If
    End Function
    Public Overrides Function Commands() As IEnumerable(Of Comando)
        Return {EditCommand, ClearCommand}
    End Function
    Public Overrides Sub OnDoubleClick()
        EditValue()
    End Sub
    Public Overrides Function DisplayText() As String
        Return Value?.FullName
    End Function
End Class
End Namespace
