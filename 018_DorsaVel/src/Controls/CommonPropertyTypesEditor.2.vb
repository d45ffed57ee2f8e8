' Property-grid editors for specific value types, all built on PropertyEditor(Of T). The abstract
' CommonPropertyTypesEditor adds an inline edit mode: while IsInEditMode, GetDisplayView swaps in
' a lazily loaded ValueEditor, and EndEditMode commits or discards its Value. The String, Uri,
' ValueType and Boolean editors reuse that base. The EngineAction, CultureInfo and ICronoConsulta
' editors derive directly from PropertyEditor and expose their own commands, refreshing
' value-dependent ones from RaiseValueChanged.
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports System.Windows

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

    ''' <summary>
    ''' When not in edit mode this only calls the base. Otherwise the commit or rollback runs before
    ''' MyBase.EndEditMode: accepting writes the editor's Value through SetValue, and cancelling
    ''' reloads the editor from GetValue so a later edit starts from the stored value.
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
    ''' Builds the edit view once and caches it in _EditView, so the dictionary is loaded and the
    ''' LostFocus handler attached only on first use. DataContext = Me makes the view's bindings
    ''' resolve against this editor, and ApplyTemplate builds its template before it is first shown.
    ''' </summary>
    Private Function GetEditor() As ValueEditor
        If _EditView Is Nothing Then
            Dim rd As New ResourceDictionary With {.Source = New Uri("pack://application:,,,/DorsaVel;component/Controls/PropertyEditors/CommonPropertyTypesViews.xaml", UriKind.Absolute)}
            _EditView = CType(rd("propertyEditModeView"), ValueEditor)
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

    ''' <summary>
    ''' Enables inline editing; BooleanPropertyEditor turns this off.
    ''' </summary>
    Public Overrides Function AllowEditMode() As Object
        Return True
    End Function
    ''' <summary>
    ''' Opens the generic value dialog for type t with the current value; the name passed is Nothing
    ''' when no PropertyInfo backs this editor.
    ''' </summary>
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
''' Typed as ValueType, so a value of any structure type fits T and uses the same inline editor.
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
''' Booleans are not edited inline: AllowEditMode is False and a double-click flips the value
''' directly.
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
        ' Stores the negated value through SetValue without opening any editor.
        SetValue(Not Value)
    End Sub


    Public Overrides Function DisplayText() As String
        Return Value.CronoSerialize
    End Function
End Class

''' <summary>
''' EngineAction values are created rather than edited inline: NewCommand asks for a job type and
''' constructs it.
''' </summary>
Public Class EngineActionPropertyEditor
    Inherits PropertyEditor(Of EngineAction)

    Public Sub New(obj As Object)
        MyBase.New(obj)
        ' Each constructor builds NewCommand after the base call; its can-execute lambda re-reads
        ' GetValue on every query, so it is enabled only while the property holds Nothing.
        NewCommand = New Comando(Literals._New, AddressOf NewAction, Function() GetValue() Is Nothing)
    End Sub

    Public Sub New(obj As Object, node As InstanceNode)
        MyBase.New(obj, node)
        NewCommand = New Comando(Literals._New, AddressOf NewAction, Function() GetValue() Is Nothing)
    End Sub

    Public Sub New(prop As Reflection.PropertyInfo, obj As Object, node As InstanceNode)
        MyBase.New(prop, obj, node)
        NewCommand = New Comando(Literals._New, AddressOf NewAction, Function() GetValue() Is Nothing)
    End Sub


    Public Overrides Function ShowEditor(t As Type) As Object
        Return Paneles.PanelEditValue.Show(t, Value, [Property]?.Name)
    End Function

    ''' <summary>
    ''' When the selection returns Nothing the property is left unchanged; otherwise the chosen
    ''' type's constructor is invoked and the new instance stored.
    ''' </summary>
    Private Sub NewAction()
        Dim t = Paneles.PanelNewJob.SelectJobType()
        If t IsNot Nothing Then
            SetValue(t.InvokeConstructor)
        End If
    End Sub

    Public Overrides Function Commands() As IEnumerable(Of Comando)
        Return New Comando() {NewCommand, ClearCommand}
    End Function

    ''' <summary>
    ''' Refreshes NewCommand after every change so it disables once an action is set and re-enables
    ''' when the value returns to Nothing.
    ''' </summary>
    Protected Overrides Sub RaiseValueChanged()
        MyBase.RaiseValueChanged()
        NewCommand.RaiseCanExecuteChanged()
    End Sub

    ''' <summary>
    ''' Empty override, so a double-click does nothing for this editor.
    ''' </summary>
    Public Overrides Sub OnDoubleClick()
    End Sub

    ''' <summary>
    ''' Shows the stored action's type via SDLOrName, or Nothing when no action is set.
    ''' </summary>
    Public Overrides Function DisplayText() As String
        Return GetValue?.GetType?.SDLOrName
    End Function
End Class


Public Class CultureInfoPropertyEditor
    Inherits PropertyEditor(Of Globalization.CultureInfo)

    Public Sub New(obj As Object)
        MyBase.New(obj)
        ' Captions are formatted once here, but the SetUICommand lambda reads CurrentUICulture
        ' when run, so a later UI culture change can make the caption and the stored culture
        ' differ.
        SetInvariantCommand = New Comando(String.Format(Literals.SetParameter, Globalization.CultureInfo.InvariantCulture.DisplayName), Sub() SetValue(Globalization.CultureInfo.InvariantCulture), Nothing)
        SetUICommand = New Comando(String.Format(Literals.SetParameter, Globalization.CultureInfo.CurrentUICulture.DisplayName), Sub() SetValue(Globalization.CultureInfo.CurrentUICulture), Nothing)
    End Sub


    Public Sub New(obj As Object, node As InstanceNode)
        MyBase.New(obj, node)
        SetInvariantCommand = New Comando(String.Format(Literals.SetParameter, Globalization.CultureInfo.InvariantCulture.DisplayName), Sub() SetValue(Globalization.CultureInfo.InvariantCulture), Nothing)
        SetUICommand = New Comando(String.Format(Literals.SetParameter, Globalization.CultureInfo.CurrentUICulture.DisplayName), Sub() SetValue(Globalization.CultureInfo.CurrentUICulture), Nothing)
    End Sub


    Public Sub New(prop As Reflection.PropertyInfo, obj As Object, node As InstanceNode)
        MyBase.New(prop, obj, node)
        SetInvariantCommand = New Comando(String.Format(Literals.SetParameter, Globalization.CultureInfo.InvariantCulture.DisplayName), Sub() SetValue(Globalization.CultureInfo.InvariantCulture), Nothing)
        SetUICommand = New Comando(String.Format(Literals.SetParameter, Globalization.CultureInfo.CurrentUICulture.DisplayName), Sub() SetValue(Globalization.CultureInfo.CurrentUICulture), Nothing)
    End Sub


    ''' <summary>
    ''' No dialog editor; values are set only through the commands.
    ''' </summary>
    Public Overrides Function ShowEditor(t As Type) As Object
        Return Nothing
    End Function


    Public Overrides Function Commands() As IEnumerable(Of Comando)
        Return New Comando() {SetInvariantCommand, SetUICommand, ClearCommand}
    End Function

    Public Overrides Function DisplayText() As String
        Return Value?.DisplayName
    End Function
End Class


Public Class ICronoConsultaPropertyEditor
    Inherits PropertyEditor(Of ICronoConsulta)

    Public Sub New(obj As Object)
        MyBase.New(obj)
        ' Passes the node's engine connection and the query's RenreVo to the values panel; enabled
        ' only while Value is not Nothing, a check refreshed by RaiseValueChanged.
        ShowValuesCommand = New Comando(Literals.ShowValues, Sub() Paneles.PanelValores.Mostrar(Node.EngineContext.Connection, Value?.RenreVo), Function() Value IsNot Nothing)
    End Sub

    Public Sub New(obj As Object, node As InstanceNode)
        MyBase.New(obj, node)
        ShowValuesCommand = New Comando(Literals.ShowValues, Sub() Paneles.PanelValores.Mostrar(Node.EngineContext.Connection, Value?.RenreVo), Function() Value IsNot Nothing)
    End Sub

    Public Sub New(prop As Reflection.PropertyInfo, obj As Object, node As InstanceNode)
        MyBase.New(prop, obj, node)
        ShowValuesCommand = New Comando(Literals.ShowValues, Sub() Paneles.PanelValores.Mostrar(Node.EngineContext.Connection, Value?.RenreVo), Function() Value IsNot Nothing)
    End Sub

    ''' <summary>
    ''' Uses the dedicated query editor with this editor's EngineContext instead of the generic
    ''' value dialog.
    ''' </summary>
    Public Overrides Function ShowEditor(t As Type) As Object
        Return Paneles.PanelEditorRenreVo.EditQuery(Value, EngineContext)
    End Function

    Public Overrides Function Commands() As IEnumerable(Of Comando)
        Return New Comando() {EditCommand, ShowValuesCommand, ClearCommand}
    End Function

    Public Overrides Sub OnDoubleClick()
        EditValue()
    End Sub

    Protected Overrides Sub RaiseValueChanged()
        MyBase.RaiseValueChanged()
        ShowValuesCommand.RaiseCanExecuteChanged()
    End Sub

    Public Overrides Function DisplayText() As String
        Dim sdl As String = Value?.SQL.EnUnaLinea
        ' Lines over 60 characters are cut to their first 50, trimmed, plus "...": a 75-character
        ' line becomes at most 53 characters, while one of exactly 60 is returned whole. With no
        ' query, sdl is Nothing and so is the result.
        If sdl IsNot Nothing AndAlso sdl.Length > 60 Then
            Return sdl.Left(50).Trim & "..."
        Else
            Return sdl
        End If

    End Function

End Class
End Namespace
