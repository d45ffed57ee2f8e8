' Property editors for a property grid. A generic base serves simple value types and switches
' between a display view and an inline editor that is loaded on demand from a XAML resource
' dictionary. Concrete editors cover strings, URIs, value types, booleans, engine actions,
' cultures and queries. Each one decides which commands it exposes, what a double-click does and
' how its value is shown as text. Editors whose commands depend on whether a value is set override
' RaiseValueChanged, so those commands re-query their CanExecute state after every change.
Imports System.Windows
Imports System.Windows.Markup
Imports System.Windows.Media.Animation
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports DorsaVel.Paneles

Namespace Controls

    Public MustInherit Class CommonPropertyTypesEditor(Of T)
        Inherits PropertyEditor(Of T)

        Sub New(ByVal obj As Object)
            MyBase.New(obj)
        End Sub

        Sub New(ByVal obj As Object, ByVal node As InstanceNode)
            MyBase.New(obj, node)
        End Sub

        Sub New(ByVal prop As System.Reflection.PropertyInfo, obj As Object, node As InstanceNode)
            MyBase.New(prop, obj, node)
        End Sub

        ''' <summary>
        ''' Commit or revert happens while _EditView still holds the user's input, before the base
        ''' leaves edit mode. Reverting reloads the stored value into the cached editor, so the next
        ''' edit session does not show the discarded input. When not in edit mode, only the base
        ''' call runs.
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
        ''' The editor is built once and cached in _EditView. Later calls reuse it, so the LostFocus
        ''' handler is attached only once.
        ''' </summary>
        Private Function GetEditor() As ValueEditor
            If _EditView Is Nothing Then
                Dim ddic As New ResourceDictionary With {.Source = New Uri("pack://application:,,,/DorsaVel;component/Controls/PropertyEditors/CommonPropertyTypesViews.xaml", UriKind.Absolute)}
                _EditView = ddic("propertyEditModeView")
                AddHandler _EditView.LostFocus, AddressOf OnEditorLostFocus
                ' Template bindings resolve against this property editor. ApplyTemplate then
                ' builds the template parts before the view is first displayed.
                _EditView.DataContext = Me
                _EditView.ApplyTemplate()
            End If
            Return _EditView
        End Function

        ''' <summary>
        ''' The same property returns either the cached inline editor or the base display view,
        ''' depending on IsInEditMode.
        ''' </summary>
        Protected Overrides Function GetDisplayView() As FrameworkElement
            Return If(IsInEditMode, GetEditor(), MyBase.GetDisplayView())
        End Function

        Public Overloads Overrides Function AllowEditMode() As Object
            Return True
        End Function

        ''' <summary>
        ''' [Property]?.Name passes Nothing as the name when this editor has no Property.
        ''' </summary>
        Public Overrides Function ShowEditor(t As Type) As Object
            Return PanelEditValue.Show(t, Value, [Property]?.Name)
        End Function

        Public Overrides Sub OnDoubleClick()
            EditValue()
        End Sub

        ''' <summary>
        ''' Order of this array is the order in which the commands are offered.
        ''' </summary>
        Public Overrides Function Commands() As IEnumerable(Of Comando)
            Return {EditCommand, ClearCommand}
        End Function

    End Class

    Public Class StringPropertyEditor
        Inherits CommonPropertyTypesEditor(Of String)
        Sub New(ByVal obj As Object)
            MyBase.New(obj)
        End Sub

        Sub New(ByVal obj As Object, ByVal node As InstanceNode)
            MyBase.New(obj, node)
        End Sub

        Sub New(ByVal prop As System.Reflection.PropertyInfo, obj As Object, node As InstanceNode)
            MyBase.New(prop, obj, node)
        End Sub
    End Class

    Public Class UriPropertyEditor
        Inherits CommonPropertyTypesEditor(Of Uri)

        Sub New(ByVal obj As Object)
            MyBase.New(obj)
        End Sub

        Sub New(ByVal obj As Object, ByVal node As InstanceNode)
            MyBase.New(obj, node)
        End Sub

        Sub New(ByVal prop As System.Reflection.PropertyInfo, obj As Object, node As InstanceNode)
            MyBase.New(prop, obj, node)
        End Sub
    End Class

    Public Class ValueTypePropertyEditor
        Inherits CommonPropertyTypesEditor(Of ValueType)

        Sub New(ByVal obj As Object)
            MyBase.New(obj)
        End Sub

        Sub New(ByVal obj As Object, ByVal node As InstanceNode)
            MyBase.New(obj, node)
        End Sub

        Sub New(ByVal prop As System.Reflection.PropertyInfo, obj As Object, node As InstanceNode)
            MyBase.New(prop, obj, node)
        End Sub


    End Class

    ''' <summary>
    ''' Booleans have no inline editor. They are changed only by double-click, which toggles the
    ''' value.
    ''' </summary>
    Public Class BooleanPropertyEditor
        Inherits CommonPropertyTypesEditor(Of Boolean)

        Sub New(ByVal obj As Object)
            MyBase.New(obj)
        End Sub

        Sub New(ByVal obj As Object, ByVal node As InstanceNode)
            MyBase.New(obj, node)
        End Sub

        Sub New(ByVal prop As System.Reflection.PropertyInfo, obj As Object, node As InstanceNode)
            MyBase.New(prop, obj, node)
        End Sub

        Public Overloads Overrides Function AllowEditMode() As Object
            Return False
        End Function

        Public Overrides Sub OnDoubleClick()
            ' Going through SetValue rather than assigning Value directly; for example, True
            ' becomes False and the usual change notification runs.
            SetValue(Not Value)
        End Sub

        Public Overrides Function DisplayText() As String
            Return Value.CronoSerialize()
        End Function

    End Class

    ''' <summary>
    ''' NewCommand is created after each base constructor has run, so its CanExecute lambda can call
    ''' GetValue. It is enabled only while no action is set.
    ''' </summary>
    Public Class EngineActionPropertyEditor
        Inherits PropertyEditor(Of EngineAction)

        Sub New(ByVal obj As Object)
            MyBase.New(obj)
            NewCommand = New Comando(Literals._New, Sub() NewAction(), Function() GetValue() Is Nothing)
        End Sub

        Sub New(ByVal obj As Object, ByVal node As InstanceNode)
            MyBase.New(obj, node)
            NewCommand = New Comando(Literals._New, Sub() NewAction(), Function() GetValue() Is Nothing)
        End Sub

        Sub New(ByVal prop As System.Reflection.PropertyInfo, obj As Object, node As InstanceNode)
            MyBase.New(prop, obj, node)
            NewCommand = New Comando(Literals._New, Sub() NewAction(), Function() GetValue() Is Nothing)
        End Sub

        Public Overrides Function ShowEditor(t As System.Type) As Object
            Return PanelEditValue.Show(t, Value, [Property]?.Name)
        End Function

        ''' <summary>
        ''' If the user cancels the type selection, JobType is Nothing and the current value stays
        ''' untouched. Otherwise a fresh instance of the chosen type replaces it.
        ''' </summary>
        Private Sub NewAction()
            Dim JobType = PanelNewJob.SelectJobType()
            If JobType IsNot Nothing Then
                SetValue(JobType.InvokeConstructor())
            End If
        End Sub

        Public Overrides Function Commands() As IEnumerable(Of Comando)
            Return {NewCommand, ClearCommand}
        End Function

        ''' <summary>
        ''' Re-evaluates NewCommand, so it disables once an action is assigned and enables again
        ''' after ClearCommand empties the value.
        ''' </summary>
        Protected Overrides Sub RaiseValueChanged()
            MyBase.RaiseValueChanged()
            NewCommand.RaiseCanExecuteChanged()
        End Sub

        ''' <summary>
        ''' Double-click has no effect here; a value is created only through NewCommand.
        ''' </summary>
        Public Overrides Sub OnDoubleClick()
        End Sub

        ''' <summary>
        ''' Shows the action's type through SDLOrName rather than its contents, or Nothing when
        ''' unset.
        ''' </summary>
        Public Overrides Function DisplayText() As String
            Dim f = GetValue()
            If f Is Nothing Then Return Nothing
            Return f.GetType.SDLOrName
        End Function

    End Class

    ''' <summary>
    ''' Offers two commands that set the invariant culture or the current UI culture.
    ''' </summary>
    Public Class CultureInfoPropertyEditor
        Inherits PropertyEditor(Of System.Globalization.CultureInfo)

        Sub New(ByVal obj As Object)
            MyBase.New(obj)
            ' The labels are formatted once, at construction. The lambdas, however, read
            ' CurrentUICulture when executed, so the label can differ from the culture applied if
            ' the UI culture changes in between.
            SetInvariantCommand = New Comando($"{String.Format(Literals.SetParameter, System.Globalization.CultureInfo.InvariantCulture.DisplayName)}", Sub() SetValue(System.Globalization.CultureInfo.InvariantCulture))
            SetUICommand = New Comando($"{String.Format(Literals.SetParameter, System.Globalization.CultureInfo.CurrentUICulture.DisplayName)}", Sub() SetValue(System.Globalization.CultureInfo.CurrentUICulture))
        End Sub

        Sub New(ByVal obj As Object, ByVal node As InstanceNode)
            MyBase.New(obj, node)
            SetInvariantCommand = New Comando($"{String.Format(Literals.SetParameter, System.Globalization.CultureInfo.InvariantCulture.DisplayName)}", Sub() SetValue(System.Globalization.CultureInfo.InvariantCulture))
            SetUICommand = New Comando($"{String.Format(Literals.SetParameter, System.Globalization.CultureInfo.CurrentUICulture.DisplayName)}", Sub() SetValue(System.Globalization.CultureInfo.CurrentUICulture))
        End Sub

        Sub New(ByVal prop As System.Reflection.PropertyInfo, obj As Object, node As InstanceNode)
            MyBase.New(prop, obj, node)
            SetInvariantCommand = New Comando($"{String.Format(Literals.SetParameter, System.Globalization.CultureInfo.InvariantCulture.DisplayName)}", Sub() SetValue(System.Globalization.CultureInfo.InvariantCulture))
            SetUICommand = New Comando($"{String.Format(Literals.SetParameter, System.Globalization.CultureInfo.CurrentUICulture.DisplayName)}", Sub() SetValue(System.Globalization.CultureInfo.CurrentUICulture))
        End Sub

        ''' <summary>
        ''' No editor dialog exists for cultures; the value changes only through the commands.
        ''' </summary>
        Public Overrides Function ShowEditor(t As System.Type) As Object
            Return Nothing
        End Function

        Public Overrides Function Commands() As IEnumerable(Of Comando)
            Return {SetInvariantCommand, SetUICommand, ClearCommand}
        End Function

        Public Overrides Function DisplayText() As String
            Return Value?.DisplayName
        End Function

    End Class

    ''' <summary>
    ''' ShowValuesCommand is enabled only while a query is set. It hands the node's engine
    ''' connection and the query's RenreVo result to PanelValores.
    ''' </summary>
    Public Class ICronoConsultaPropertyEditor
        Inherits PropertyEditor(Of ICronoConsulta)

        Sub New(ByVal obj As Object)
            MyBase.New(obj)
            ShowValuesCommand = New Comando(Literals.ShowValues, Sub() PanelValores.Mostrar(Node.EngineContext.Connection, Value?.RenreVo()), Function() Value IsNot Nothing)
        End Sub

        Sub New(ByVal obj As Object, ByVal node As InstanceNode)
            MyBase.New(obj, node)
            ShowValuesCommand = New Comando(Literals.ShowValues, Sub() PanelValores.Mostrar(Node.EngineContext.Connection, Value?.RenreVo()), Function() Value IsNot Nothing)
        End Sub

        Sub New(ByVal prop As System.Reflection.PropertyInfo, obj As Object, node As InstanceNode)
            MyBase.New(prop, obj, node)
            ShowValuesCommand = New Comando(Literals.ShowValues, Sub() PanelValores.Mostrar(Node.EngineContext.Connection, Value?.RenreVo()), Function() Value IsNot Nothing)
        End Sub

        ''' <summary>
        ''' Opens the query editor with the current query and EngineContext; the returned object is
        ''' what the base editing flow receives.
        ''' </summary>
        Public Overrides Function ShowEditor(t As System.Type) As Object
            Return PanelEditorRenreVo.EditQuery(Value, EngineContext)
        End Function

        Public Overrides Function Commands() As IEnumerable(Of Comando)
            Return {EditCommand, ShowValuesCommand, ClearCommand}
        End Function

        Public Overrides Sub OnDoubleClick()
            Me.EditValue()
        End Sub

        ''' <summary>
        ''' Refreshes ShowValuesCommand so it follows the query being set or cleared.
        ''' </summary>
        Protected Overrides Sub RaiseValueChanged()
            MyBase.RaiseValueChanged()
            ShowValuesCommand.RaiseCanExecuteChanged()
        End Sub

        ''' <summary>
        ''' The SQL is flattened to one line by EnUnaLinea. Text over 60 characters is cut with
        ''' Left(50), trimmed and given "...". For example, a 75-character statement shows at most
        ''' 50 characters plus "...", while a 60-character one is shown whole. With no query the
        ''' result is Nothing.
        ''' </summary>
        Public Overrides Function DisplayText() As String
            Dim c = Value
            Dim t = c?.SQL.EnUnaLinea
            Return If(t IsNot Nothing AndAlso t.Length > 60, t.Left(50).Trim & "...", t)
        End Function

    End Class

End Namespace
