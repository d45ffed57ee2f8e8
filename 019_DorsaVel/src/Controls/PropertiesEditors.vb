' Property editors for a property grid, one class per value type, each built on PropertyEditor(Of
' T). They differ in how a value is picked: an inline edit view, a modal panel or dialog, a fixed
' command, or cycling on double-click. They also differ in the text shown when no editor is open.
' Commands() sets which actions each editor offers. Editors whose commands depend on the current
' value override RaiseValueChanged, so those commands re-check whether they can run each time the
' value changes.
Imports System.Globalization
Imports System.IO
Imports ValmeZo
Imports Sydadex.Sql
Imports System.Windows
Imports System.ComponentModel
Imports Microsoft.Win32

Namespace Controls

    ''' <summary>
    ''' Shared base for editors of simple values that can be edited inline. It lazily builds one
    ''' edit view per instance and shows it in place of the base display view while in edit mode. It
    ''' writes back to, or reloads from, the property when edit mode ends.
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
        ''' When accepting, the edit view's value is pushed to the property. When cancelling, the
        ''' edit view is reset from the property, so a reused cached view does not show the
        ''' abandoned edit next time. The base call runs after either branch, so the value is
        ''' settled before edit mode is left.
        ''' </summary>
        Friend Overrides Sub EndEditMode(acceptChanges As Boolean)
            If Me.IsInEditMode Then
                If acceptChanges Then
                    Me.SetValue(Me._EditView.Value)
                Else
                    Me._EditView.Value = Me.GetValue()
                End If
            End If
            MyBase.EndEditMode(acceptChanges)
        End Sub

        ''' <summary>
        ''' Creates the view only on first use and caches it in _EditView, so the LostFocus handler
        ''' is attached once. DataContext is set to this editor so the view's bindings resolve
        ''' against it. ApplyTemplate is called so the templated parts exist before the view is
        ''' first displayed.
        ''' </summary>
        Private Function GetEditor() As ValueEditor
            If Me._EditView Is Nothing Then
                Dim dic As New ResourceDictionary() With {.Source = New Uri("pack://application:,,,/DorsaVel;component/Controls/PropertyEditors/CommonPropertyTypesViews.xaml", UriKind.Absolute)}
                Me._EditView = dic("propertyEditModeView")
                AddHandler Me._EditView.LostFocus, AddressOf Me.OnEditorLostFocus
                Me._EditView.DataContext = Me
                Me._EditView.ApplyTemplate()
            End If
            Return Me._EditView
        End Function

        ''' <summary>
        ''' Edit mode swaps in the cached edit view; otherwise the base class supplies the read-only
        ''' display.
        ''' </summary>
        Protected Overrides Function GetDisplayView() As FrameworkElement
            If Me.IsInEditMode Then
                Return Me.GetEditor()
            Else
                Return MyBase.GetDisplayView
            End If
        End Function

        Public Overrides Function AllowEditMode() As Object
            Return True
        End Function

        ''' <summary>
        ''' Opens the generic value panel for the requested type, starting from the current value
        ''' and titled with the property name when a property is known.
        ''' </summary>
        Public Overrides Function ShowEditor(t As Type) As Object
            Return Paneles.PanelEditValue.Show(t, Me.Value, Me.Property?.Name)
        End Function

        Public Overrides Sub OnDoubleClick()
            Me.EditValue()
        End Sub

        Public Overrides Function Commands() As IEnumerable(Of Comando)
            Return {Me.EditCommand, Me.ClearCommand}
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
    ''' Covers value-type properties through the ValueType base, so one editor serves many struct
    ''' types.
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

    ''' <summary>
    ''' Booleans have no inline editor. A double-click flips the value directly, so True becomes
    ''' False and back.
    ''' </summary>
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

        Public Overrides Function AllowEditMode() As Object
            Return False
        End Function

        Public Overrides Sub OnDoubleClick()
            Me.SetValue(Not Me.Value)
        End Sub

        ''' <summary>
        ''' Formats the current value with CronoSerialize rather than Boolean.ToString.
        ''' </summary>
        Public Overrides Function DisplayText() As String
            Return Me.Value.CronoSerialize
        End Function
    End Class

    ''' <summary>
    ''' Data-source properties are chosen from the data source panel, with the current value offered
    ''' as the default.
    ''' </summary>
    Public Class ConnectionPropertyEditor
        Inherits PropertyEditor(Of Sql.IDataSource)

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
            Return Paneles.PanelDataSource.Select(New Paneles.PanelDataSourceOptions() With {.DefaultValue = Me.Value})
        End Function

        Public Overrides Function Commands() As IEnumerable(Of Comando)
            Return {Me.EditCommand, Me.ClearCommand}
        End Function

        Public Overrides Sub OnDoubleClick()
            Me.EditValue()
        End Sub

        ''' <summary>
        ''' Shows a fixed label when a data source is set and nothing when it is empty.
        ''' </summary>
        Public Overrides Function DisplayText() As String
            Return If(Me.Value IsNot Nothing, "DATA SOURCE", Nothing)
        End Function
    End Class

    ''' <summary>
    ''' Culture properties are set only through commands, to the invariant culture or the current UI
    ''' culture, or cleared. No editor panel is offered.
    ''' </summary>
    Public Class CultureInfoPropertyEditor
        Inherits PropertyEditor(Of CultureInfo)

        ''' <summary>
        ''' The command captions are formatted when the editor is created, so they hold the culture
        ''' display names as they were at that moment.
        ''' </summary>
        Public ReadOnly Property SetInvariantCommand As New Comando(String.Format(Common.Language.Literals.SetParameter, CultureInfo.InvariantCulture.DisplayName), Sub() Me.SetValue(CultureInfo.InvariantCulture), Nothing)
        Public ReadOnly Property SetUICommand As New Comando(String.Format(Common.Language.Literals.SetParameter, CultureInfo.CurrentUICulture.DisplayName), Sub() Me.SetValue(CultureInfo.CurrentUICulture), Nothing)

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
        ''' Returning Nothing means no editor panel exists for cultures; changes come only from the
        ''' commands below.
        ''' </summary>
        Public Overrides Function ShowEditor(t As Type) As Object
            Return Nothing
        End Function

        Public Overrides Function Commands() As IEnumerable(Of Comando)
            Return {Me.SetInvariantCommand, Me.SetUICommand, Me.ClearCommand}
        End Function

        Public Overrides Function DisplayText() As String
            Return Me.Value?.DisplayName
        End Function
    End Class

    Public Class DirectoryPropertyEditor
        Inherits PropertyEditor(Of DirectoryInfo)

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
        ''' Opens a folder picker that starts at the current directory and is parented to the last
        ''' window in the application's window list. If the dialog returns Nothing, the current
        ''' value is returned so the property keeps it.
        ''' </summary>
        Public Overrides Function ShowEditor(t As Type) As Object
            Dim dlg As DirectoryInfo = SelectFolderDialog.SelectFolder(New SelectFolderDialogOptions() With {.Title = Common.Language.Literals.SelectADirectory, .InitialDirectory = Me.Value, .CallingWindow = Window.GetWindow(CronoApplication.Current?.Windows.LastNotNull)})
            Return If(dlg Is Nothing, Me.Value, dlg)
        End Function

        Public Overrides Function Commands() As IEnumerable(Of Comando)
            Return {Me.EditCommand, Me.ClearCommand}
        End Function

        Public Overrides Sub OnDoubleClick()
            Me.EditValue()
        End Sub

        Public Overrides Function DisplayText() As String
            Return Me.Value?.FullName
        End Function
    End Class

    ''' <summary>
    ''' Engine-action properties start empty and are filled by choosing a job type. The chosen type
    ''' is instantiated as the new action.
    ''' </summary>
    Public Class EngineActionPropertyEditor
        Inherits PropertyEditor(Of Common.EngineAction)

        ''' <summary>
        ''' The condition makes New available only while the property has no value.
        ''' </summary>
        Public ReadOnly Property NewCommand As New Comando(Common.Language.Literals._New, AddressOf Me.NewAction, Function() Me.GetValue() Is Nothing)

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
            Return Paneles.PanelEditValue.Show(t, Me.Value, Me.Property?.Name)
        End Function

        ''' <summary>
        ''' A Nothing type from the selection panel leaves the property untouched. Otherwise the
        ''' type's constructor is invoked and the new object becomes the value.
        ''' </summary>
        Private Sub NewAction()
            Dim t As Type = Paneles.PanelNewJob.SelectJobType()
            If t IsNot Nothing Then
                Me.SetValue(t.InvokeConstructor())
            End If
        End Sub

        Public Overrides Function Commands() As IEnumerable(Of Comando)
            Return {Me.NewCommand, Me.ClearCommand}
        End Function

        ''' <summary>
        ''' After each change, NewCommand re-checks its condition. Setting an action disables New,
        ''' and clearing one enables it again.
        ''' </summary>
        Protected Overrides Sub RaiseValueChanged()
            MyBase.RaiseValueChanged()
            Me.NewCommand.RaiseCanExecuteChanged()
        End Sub

        ''' <summary>
        ''' Left empty, so a double-click on an engine action does nothing.
        ''' </summary>
        Public Overrides Sub OnDoubleClick()
        End Sub

        ''' <summary>
        ''' Shows the name derived from the action's runtime type, not the declared property type,
        ''' so subclasses display their own name.
        ''' </summary>
        Public Overrides Function DisplayText() As String
            Dim value As Object = Me.GetValue()
            If value Is Nothing Then
                Return Nothing
            End If
            Return value.GetType().SDLOrName
        End Function
    End Class

    ''' <summary>
    ''' Enum properties use the inline editor and also let a double-click step to the next declared
    ''' value.
    ''' </summary>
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
        ''' Steps through GetEnumValues order and wraps around. With values A, B, C and current
        ''' value C, IndexOf gives 2, so n is 3. Since 3 is not less than the length 3, n resets to
        ''' 0 and A is set. A value not in the list gives IndexOf -1, so n is 0 and the first value
        ''' is used.
        ''' </summary>
        Public Overrides Sub OnDoubleClick()
            Dim a As Array = Me.Property.PropertyType.GetEnumValues
            Dim n As Integer = Array.IndexOf(a, Me.Value) + 1
            If a.Length <= n Then n = 0
            Me.SetValue(a(n))
        End Sub

        ''' <summary>
        ''' Prefers the description attribute text. When it is null or empty, the value's ToString
        ''' is used instead; with no value, both paths give Nothing.
        ''' </summary>
        Public Overrides Function DisplayText() As String
            Dim d As String = Me.Value?.DescriptionAttribute()
            Return If(Not d.IsNullOrEmpty, d, Me.Value?.ToString())
        End Function
    End Class

    Public Class FilePropertyEditor
        Inherits PropertyEditor(Of FileInfo)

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
        ''' ShowDialog returns a nullable Boolean. A cancelled or Nothing result is treated as
        ''' false, so the current file is kept. The dialog opens in the current file's folder, or
        ''' with no initial folder when the property is empty.
        ''' </summary>
        Public Overrides Function ShowEditor(t As Type) As Object
            Dim dlg As Microsoft.Win32.OpenFileDialog = OpenFileDialog.CreateNew(New OpenFileDialogOptions() With {.InitialDirectory = Me.Value?.Directory})
            Return If(dlg.ShowDialog, New FileInfo(dlg.FileName), Me.Value)
        End Function

        Public Overrides Function Commands() As IEnumerable(Of Comando)
            Return {Me.EditCommand, Me.ClearCommand}
        End Function

        Public Overrides Sub OnDoubleClick()
            Me.EditValue()
        End Sub

        Public Overrides Function DisplayText() As String
            Return Me.Value?.FullName
        End Function
    End Class

    ''' <summary>
    ''' Query properties are edited in the query editor panel using this editor's engine context. A
    ''' further command lists the query's values through the node's engine-context connection.
    ''' </summary>
    Public Class ICronoConsultaPropertyEditor
        Inherits PropertyEditor(Of Sql.ISydadexConsulta)


        Public Sub New(obj As Object)
            MyBase.New(obj)
        End Sub

        Public Sub New(obj As Object, node As InstanceNode)
            MyBase.New(obj, node)
        End Sub

        Public Overrides Function ShowEditor(t As Type) As Object
            Return Paneles.PanelEditorRenreVo.EditQuery(Me.Value, Me.EngineContext)
        End Function

        ''' <summary>
        ''' Runs only while a query is set. It passes the query's RenreVo result and the node's
        ''' connection to the values panel.
        ''' </summary>
        Public ReadOnly Property ShowValuesCommand As New Comando(Common.Language.Literals.ShowValues, Sub() Paneles.PanelValores.Mostrar(Me.Node.EngineContext.Connection, Me.Value?.RenreVo()), Function() Me.Value IsNot Nothing)

        Public Overrides Function Commands() As IEnumerable(Of Comando)
            Return {Me.EditCommand, Me.ShowValuesCommand, Me.ClearCommand}
        End Function

        Public Overrides Sub OnDoubleClick()
            Me.EditValue()
        End Sub

        ''' <summary>
        ''' After each change, ShowValuesCommand re-checks its condition so it follows whether a
        ''' query is present.
        ''' </summary>
        Protected Overrides Sub RaiseValueChanged()
            Call MyBase.RaiseValueChanged()
            Me.ShowValuesCommand.RaiseCanExecuteChanged()
        End Sub

        Public Sub New(prop As Reflection.PropertyInfo, obj As Object, node As InstanceNode)
            MyBase.New(prop, obj, node)
        End Sub

        ''' <summary>
        ''' Collapses the SQL to one line and shortens long text. An 80-character line becomes its
        ''' first 50 characters, trimmed, plus "...". A line of 51 to 60 characters is shown whole.
        ''' A missing query makes the length check Nothing, which If treats as false, so Nothing is
        ''' returned.
        ''' </summary>
        Public Overrides Function DisplayText() As String
            Dim s = Me.Value?.SQL().EnUnaLinea()
            Return If(s?.Length > 60, s.Left(50).Trim & "...", s)
        End Function
    End Class


End Namespace
