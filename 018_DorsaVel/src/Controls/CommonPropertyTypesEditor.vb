' Property-grid editors for common property types. CommonPropertyTypesEditor lets the string, Uri
' and value-type editors swap their display for an inline edit view while in edit mode, then
' commit or discard its value when edit mode ends. The Boolean editor opts out of that view and
' toggles instead. The data-source, culture, directory and engine-action editors derive straight
' from PropertyEditor and change values through a dialog or their own commands.
Imports System.ComponentModel
Imports System.Globalization
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports System.Windows
Imports System.Windows.Threading
Imports System.Runtime.CompilerServices
Imports System.IO
Imports DorsaVel.Controls

Namespace Controls
''' <summary>
''' Shared base for inline editing: GetDisplayView returns the cached edit view while IsInEditMode,
''' and EndEditMode moves values between that view and the property.
''' </summary>
Public MustInherit Class CommonPropertyTypesEditor(Of T)
	Inherits PropertyEditor(Of T)

	Sub New(obj As Object)
		MyBase.New(obj)
	End Sub

	Sub New(obj As Object, node As InstanceNode)
		MyBase.New(obj, node)
	End Sub

	Sub New(prop As Reflection.PropertyInfo, obj As Object, node As InstanceNode)
		MyBase.New(prop, obj, node)
	End Sub

	''' <summary>
	''' Accepting copies the edit view's Value into the property. Cancelling reloads the view from
	''' the stored value, so a discarded entry is not shown next time. Both happen only while still
	''' in edit mode, before the base class runs its part.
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
	''' Builds the edit view on first use and caches it in _EditView, so the LostFocus handler is
	''' attached only once. Loading a fresh ResourceDictionary gives each editor its own view
	''' instance. The DataContext is this editor so the view binds to it, and ApplyTemplate builds
	''' the template before the view is first shown.
	''' </summary>
	Private Function GetEditor() As ValueEditor
		If _EditView Is Nothing Then
			Dim dictionary As New ResourceDictionary
			dictionary.Source = New Uri("pack://application:,,,/DorsaVel;component/Controls/PropertyEditors/CommonPropertyTypesViews.xaml", UriKind.Absolute)
			_EditView = dictionary("propertyEditModeView")
			AddHandler _EditView.LostFocus, AddressOf OnEditorLostFocus
			_EditView.DataContext = Me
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
		Return New Comando() {EditCommand, ClearCommand}
	End Function

End Class
End Namespace

Namespace Controls
Public Class StringPropertyEditor : Inherits CommonPropertyTypesEditor(Of String)

	Sub New(obj As Object)
		MyBase.New(obj)
	End Sub

	Sub New(obj As Object, node As InstanceNode)
		MyBase.New(obj, node)
	End Sub

	Sub New(prop As Reflection.PropertyInfo, obj As Object, node As InstanceNode)
		MyBase.New(prop, obj, node)
	End Sub

End Class
End Namespace

Namespace Controls
Public Class UriPropertyEditor : Inherits CommonPropertyTypesEditor(Of Uri)

	Sub New(obj As Object)
		MyBase.New(obj)
	End Sub

	Sub New(obj As Object, node As InstanceNode)
		MyBase.New(obj, node)
	End Sub

	Sub New(prop As Reflection.PropertyInfo, obj As Object, node As InstanceNode)
		MyBase.New(prop, obj, node)
	End Sub

End Class
End Namespace

Namespace Controls
Public Class ValueTypePropertyEditor : Inherits CommonPropertyTypesEditor(Of System.ValueType)

	Sub New(obj As Object)
		MyBase.New(obj)
	End Sub

	Sub New(obj As Object, node As InstanceNode)
		MyBase.New(obj, node)
	End Sub

	Sub New(prop As Reflection.PropertyInfo, obj As Object, node As InstanceNode)
		MyBase.New(prop, obj, node)
	End Sub

End Class
End Namespace

Namespace Controls
Public Class BooleanPropertyEditor : Inherits CommonPropertyTypesEditor(Of Boolean)

	Sub New(obj As Object)
		MyBase.New(obj)
	End Sub

	Sub New(obj As Object, node As InstanceNode)
		MyBase.New(obj, node)
	End Sub

	Sub New(prop As Reflection.PropertyInfo, obj As Object, node As InstanceNode)
		MyBase.New(prop, obj, node)
	End Sub

	''' <summary>
	''' Booleans get no inline edit view; they change only by toggling.
	''' </summary>
	Public Overrides Function AllowEditMode() As Object
		Return False
	End Function

	''' <summary>
	''' Double-click flips the value, so True becomes False, and writes it back through SetValue.
	''' </summary>
	Public Overrides Sub OnDoubleClick()
		SetValue(Not Value)
	End Sub

	Public Overrides Function DisplayText() As String
		Return Value.SydadexSerialize
	End Function

End Class
End Namespace

Namespace Controls
Public Class ConnectionPropertyEditor : Inherits PropertyEditor(Of IDataSource)

	Sub New(obj As Object)
		MyBase.New(obj)
	End Sub

	Sub New(obj As Object, node As InstanceNode)
		MyBase.New(obj, node)
	End Sub

	Sub New(prop As Reflection.PropertyInfo, obj As Object, node As InstanceNode)
		MyBase.New(prop, obj, node)
	End Sub

	''' <summary>
	''' Opens the data-source selector with the current source preselected.
	''' </summary>
	Public Overrides Function ShowEditor(t As Type) As Object
		Return Paneles.PanelDataSource.Select(New Paneles.PanelDataSourceOptions With {
		.DefaultValue = Value
		})
	End Function

	Public Overrides Function Commands() As IEnumerable(Of Comando)
		Return New Comando() {EditCommand, ClearCommand}
	End Function

	Public Overrides Sub OnDoubleClick()
		EditValue()
	End Sub

	''' <summary>
	''' Shows a fixed label whenever a source is set, without describing the source, and nothing
	''' when it is unset.
	''' </summary>
	Public Overrides Function DisplayText() As String
		If Value IsNot Nothing Then
			Return "DATA SOURCE"
		End If
		Return Nothing
	End Function

End Class
End Namespace

Namespace Controls
Public Class CultureInfoPropertyEditor : Inherits PropertyEditor(Of CultureInfo)

	Sub New(obj As Object)
		MyBase.New(obj)
	End Sub

	Sub New(obj As Object, node As InstanceNode)
		MyBase.New(obj, node)
	End Sub

	Sub New(prop As Reflection.PropertyInfo, obj As Object, node As InstanceNode)
		MyBase.New(prop, obj, node)
	End Sub

	''' <summary>
	''' Cultures are chosen through the commands below rather than a dialog.
	''' </summary>
	Public Overrides Function ShowEditor(t As Type) As Object
		Return Nothing
	End Function

	''' <summary>
	''' Captions are built once, when the editor is created, but the lambdas read the culture only
	''' when they run. A UI culture changed later is therefore applied, even though the caption
	''' still names the old one.
	''' </summary>
	Public SetInvariantCommand As New Comando(String.Format(Literals.SetParameter, CultureInfo.InvariantCulture.DisplayName), Sub() SetValue(CultureInfo.InvariantCulture))
	Public SetUICommand As New Comando(String.Format(Literals.SetParameter, CultureInfo.CurrentUICulture.DisplayName), Sub() SetValue(CultureInfo.CurrentUICulture))

	Public Overrides Function Commands() As IEnumerable(Of Comando)
		Return New Comando() {SetInvariantCommand, SetUICommand, ClearCommand}
	End Function

	Public Overrides Function DisplayText() As String
		Return Value?.DisplayName
	End Function

End Class
End Namespace

Namespace Controls
Public Class DirectoryPropertyEditor : Inherits PropertyEditor(Of DirectoryInfo)

	Sub New(obj As Object)
		MyBase.New(obj)
	End Sub

	Sub New(obj As Object, node As InstanceNode)
		MyBase.New(obj, node)
	End Sub

	Sub New(prop As Reflection.PropertyInfo, obj As Object, node As InstanceNode)
		MyBase.New(prop, obj, node)
	End Sub

	''' <summary>
	''' Opens a folder picker that starts at the current directory and is owned by the application's
	''' last window. When no folder is picked, the current Value is returned instead of Nothing.
	''' </summary>
	Public Overrides Function ShowEditor(t As Type) As Object
		Dim dialog As DirectoryInfo = SelectFolderDialog.SelectFolder(New SelectFolderDialogOptions With {
			.Title = Literals.SelectADirectory, .InitialDirectory = Value, .CallingWindow = Window.GetWindow(SydadexApplication.Current?.Windows.LastNotNull)
																										   })
		If dialog Is Nothing Then
			Return Value
		Else
			Return dialog
		End If

	End Function

	Public Overrides Function Commands() As IEnumerable(Of Comando)
		Return New Comando() {EditCommand, ClearCommand}
	End Function

	Public Overrides Sub OnDoubleClick()
		EditValue()
	End Sub

	Public Overrides Function DisplayText() As String
		Return Value?.FullName
	End Function

End Class
End Namespace

Namespace Controls
Public Class EngineActionPropertyEditor : Inherits PropertyEditor(Of Common.EngineAction)

	Sub New(obj As Object)
		MyBase.New(obj)
	End Sub

	Sub New(obj As Object, node As InstanceNode)
		MyBase.New(obj, node)
	End Sub

	Sub New(prop As Reflection.PropertyInfo, obj As Object, node As InstanceNode)
		MyBase.New(prop, obj, node)
	End Sub

	Public Overrides Function ShowEditor(t As Type) As Object
		Return Paneles.PanelEditValue.Show(t, Value, [Property]?.Name)
	End Function

	''' <summary>
	''' Asks for a job type and, only if one is chosen, sets a new instance built by its
	''' constructor.
	''' </summary>
	Private Sub NewAction()
		Dim t As Type = Paneles.PanelNewJob.SelectJobType
		If t IsNot Nothing Then
			SetValue(t.InvokeConstructor)
		End If
	End Sub
	''' <summary>
	''' Enabled only while no action is set, so New cannot replace an existing action; Clear must
	''' run first.
	''' </summary>
	Public NewCommand As New Comando(Literals._New, Sub() NewAction, Function() GetValue() Is Nothing)

	Public Overrides Function Commands() As IEnumerable(Of Comando)
		Return New Comando() {NewCommand, ClearCommand}
	End Function

	''' <summary>
	''' Re-evaluates NewCommand after every value change, so it disables once an action is set and
	''' enables again after Clear.
	''' </summary>
	Protected Overrides Sub RaiseValueChanged()
		MyBase.RaiseValueChanged()
		NewCommand.RaiseCanExecuteChanged()
	End Sub

	''' <summary>
	''' Double-click deliberately does nothing for this editor.
	''' </summary>
	Public Overrides Sub OnDoubleClick()
	End Sub

	''' <summary>
	''' Shows the action's runtime type rather than its contents, and Nothing when unset.
	''' </summary>
	Public Overrides Function DisplayText() As String
		Dim v = GetValue()
		If v Is Nothing Then Return Nothing
		Return v.GetType.SDLOrName
	End Function

End Class
End Namespace
