' Provides the XAML helpers of the interface: markup extensions that list an enum's values,
' converters between values and visibility, Booleans or enum numbers, a behaviour that runs a
' command on a key, and small controls. Most controls expose dependency properties and keep them
' in step with an inner standard control, through a binding, a change callback or an event
' handler, with a guard where the two sides would otherwise feed each other.
' ControlVerValoresTabla runs a query text and shows its rows. ControlFieldValues builds that
' query text from a table or subquery and a field, and leaves running it to the base class.
Imports System.Globalization
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Input
Imports System.Windows.Markup

''' <summary>
''' A value of an enum for a list: its description (Key) and the value.
''' </summary>
Public Class EnumSourceItem
    ''' <summary>
    ''' Key is the text a list shows for the value, and Value is the boxed enum member itself, so a
    ''' selection binds straight to the enum.
    ''' </summary>
    Public Sub New(key As String, value As Object)
        Me.Key = key
        Me.Value = value
    End Sub
    Public ReadOnly Property Key As String
    Public ReadOnly Property Value As Object
    ''' <summary>
    ''' Returns the member's name (from Value), not Key, and Nothing when Value is Nothing.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Value?.ToString
    End Function
End Class

''' <summary>
''' The values of an enum, as the items of a list ({EnumSource {x:Type T}}).
''' </summary>
Public Class EnumSource
    Inherits MarkupExtension

    ''' <summary>
    ''' The parameterless constructor lets XAML set EnumType as a named property.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' This constructor takes the positional argument of {EnumSource {x:Type T}}.
    ''' </summary>
    Public Sub New(enumType As Type)
        Me.EnumType = enumType
    End Sub

    Public Property EnumType As Type

    ''' <summary>
    ''' Builds a new list each time it is evaluated, one item per value of Enum.GetValues. For
    ''' example, PanelEnvironmentInformationViews gives five items, Runtime through Installation,
    ''' each keyed by what DescriptionAttribute() returns for it. A type that is not an enum makes
    ''' GetValues throw.
    ''' </summary>
    Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object
        If EnumType Is Nothing Then Return Nothing
        Return [Enum].GetValues(EnumType).Cast(Of [Enum]).Select(Function(v) New EnumSourceItem(v.DescriptionAttribute(), v)).ToList
    End Function

End Class

''' <summary>
''' Visible when True, collapsed otherwise ({BoolToVisibilityConverter}).
''' </summary>
Public Class BoolToVisibilityConverter
    Inherits MarkupExtension
    Implements IValueConverter

    ''' <summary>
    ''' Returns itself, so the extension is the converter and needs no resource entry.
    ''' </summary>
    Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object
        Return Me
    End Function

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' Only a boxed True gives Visible. False, Nothing and any other type, even the string
        ' "True", give Collapsed, and Hidden is never produced.
        Return If(TypeOf value Is Boolean AndAlso CBool(value), Visibility.Visible, Visibility.Collapsed)
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        ' Visible maps back to True, and Hidden, Collapsed or a non-Visibility value map to False.
        Return TypeOf value Is Visibility AndAlso CType(value, Visibility) = Visibility.Visible
    End Function

End Class

''' <summary>
''' Runs the command when the key is pressed in the element it is attached to.
''' </summary>
Public Class KeyDownCommandBehavior
    Inherits DevExpress.Mvvm.UI.Interactivity.Behavior(Of UIElement)

    Public Shared ReadOnly CommandProperty As DependencyProperty = DependencyProperty.Register(NameOf(Command), GetType(ICommand), GetType(KeyDownCommandBehavior))
    ''' <summary>
    ''' With no KeyPressed set, the behaviour reacts to Enter.
    ''' </summary>
    Public Shared ReadOnly KeyPressedProperty As DependencyProperty = DependencyProperty.Register(NameOf(KeyPressed), GetType(Key), GetType(KeyDownCommandBehavior), New PropertyMetadata(Key.Enter))

    Public Property Command As ICommand
        Get
            Return GetValue(CommandProperty)
        End Get
        Set(value As ICommand)
            SetValue(CommandProperty, value)
        End Set
    End Property

    Public Property KeyPressed As Key
        Get
            Return GetValue(KeyPressedProperty)
        End Get
        Set(value As Key)
            SetValue(KeyPressedProperty, value)
        End Set
    End Property

    Protected Overrides Sub OnAttached()
        MyBase.OnAttached()
        ' The handler is attached only once the behaviour has an element. OnDetaching removes it
        ' while AssociatedObject is still set.
        AddHandler AssociatedObject.KeyDown, AddressOf OnKeyDown
    End Sub

    Protected Overrides Sub OnDetaching()
        RemoveHandler AssociatedObject.KeyDown, AddressOf OnKeyDown
        MyBase.OnDetaching()
    End Sub

    Private Sub OnKeyDown(sender As Object, e As KeyEventArgs)
        ' The command always gets Nothing as its parameter. The key is marked handled only when
        ' the command actually ran, so a key whose command cannot execute goes on to the other
        ' handlers.
        If e.Key = KeyPressed AndAlso Command IsNot Nothing AndAlso Command.CanExecute(Nothing) Then
            Command.Execute(Nothing)
            e.Handled = True
        End If
    End Sub

End Class

''' <summary>
''' A password box whose Password can be bound.
''' </summary>
Public Class Contraseña
    Inherits UserControl

    ''' <summary>
    ''' Two-way by default, so a XAML binding on Password writes back without a Mode.
    ''' </summary>
    Public Shared ReadOnly PasswordProperty As DependencyProperty = DependencyProperty.Register(NameOf(Password), GetType(String), GetType(Contraseña),
        New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, AddressOf OnPasswordChanged))

    Private ReadOnly Box As New PasswordBox
    ''' <summary>
    ''' Set while the box's own change is copied into Password. OnPasswordChanged then skips writing
    ''' the same text back into the box, which would otherwise loop box, property and box on every
    ''' keystroke.
    ''' </summary>
    Private Updating As Boolean

    Public Sub New()
        Content = Box
        AddHandler Box.PasswordChanged, Sub()
                                            Updating = True
                                            Password = Box.Password
                                            Updating = False
                                        End Sub
    End Sub

    Public Property Password As String
        Get
            Return GetValue(PasswordProperty)
        End Get
        Set(value As String)
            SetValue(PasswordProperty, value)
        End Set
    End Property

    Private Shared Sub OnPasswordChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim c = DirectCast(d, Contraseña)
        ' A Nothing from the binding clears the box as an empty string. WPF calls this only when
        ' the value differs from the old one.
        If Not c.Updating Then c.Box.Password = If(CStr(e.NewValue), "")
    End Sub

End Class

''' <summary>
''' A text box under its name.
''' </summary>
Public Class SydadexVerticalTextBox
    Inherits Control

    ''' <summary>
    ''' Text is two-way by default, and DisplayName is one-way.
    ''' </summary>
    Public Shared ReadOnly TextProperty As DependencyProperty = DependencyProperty.Register(NameOf(Text), GetType(String), GetType(SydadexVerticalTextBox), New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault))
    Public Shared ReadOnly DisplayNameProperty As DependencyProperty = DependencyProperty.Register(NameOf(DisplayName), GetType(String), GetType(SydadexVerticalTextBox))

    Shared Sub New()
        ' Overriding the template metadata gives every instance this template without a style.
        ' Both inner controls bind through TemplatedParent, and the TextBox pushes Text on each
        ' keystroke (UpdateSourceTrigger=PropertyChanged).
        TemplateProperty.OverrideMetadata(GetType(SydadexVerticalTextBox), New FrameworkPropertyMetadata(Controls.ParseTemplate(
            "<StackPanel Margin=""0,2""><Label Content=""{Binding DisplayName, RelativeSource={RelativeSource TemplatedParent}}"" Padding=""0,2""/>" &
            "<TextBox Text=""{Binding Text, RelativeSource={RelativeSource TemplatedParent}, UpdateSourceTrigger=PropertyChanged}""/></StackPanel>")))
    End Sub

    Public Property Text As String
        Get
            Return GetValue(TextProperty)
        End Get
        Set(value As String)
            SetValue(TextProperty, value)
        End Set
    End Property

    Public Property DisplayName As String
        Get
            Return GetValue(DisplayNameProperty)
        End Get
        Set(value As String)
            SetValue(DisplayNameProperty, value)
        End Set
    End Property

End Class

Namespace View

    ''' <summary>
    ''' A field of a form: its title beside the content.
    ''' </summary>
    Public Class FormItem
        Inherits ContentControl

        Public Shared ReadOnly TitleProperty As DependencyProperty = DependencyProperty.Register(NameOf(Title), GetType(String), GetType(FormItem))

        Shared Sub New()
            ' The label is docked left at 120 units or wider, and the ContentPresenter, as the
            ' DockPanel's last child, fills the rest. Labels of fields stacked together therefore
            ' line up when their titles are short.
            TemplateProperty.OverrideMetadata(GetType(FormItem), New FrameworkPropertyMetadata(Controls.ParseTemplate(
                "<DockPanel Margin=""0,2""><Label DockPanel.Dock=""Left"" MinWidth=""120"" Content=""{Binding Title, RelativeSource={RelativeSource TemplatedParent}}""/>" &
                "<ContentPresenter/></DockPanel>")))
        End Sub

        Public Property Title As String
            Get
                Return GetValue(TitleProperty)
            End Get
            Set(value As String)
                SetValue(TitleProperty, value)
            End Set
        End Property

    End Class

End Namespace

Namespace Controls

    ''' <summary>
    ''' An enum value as its number (as a Boolean: not zero); back, the number as the enum value.
    ''' </summary>
    Public Class EnumToIntConverter
        Implements IValueConverter

        ''' <summary>
        ''' Nothing passes through unchanged. Other values become their number, and Boolean or
        ''' Boolean? targets get whether it is non-zero, so a member whose value is 2 gives True and
        ''' one whose value is 0 gives False.
        ''' </summary>
        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
            If value Is Nothing Then Return Nothing
            Dim n = System.Convert.ToInt32(value, culture)
            If targetType Is GetType(Boolean) OrElse targetType Is GetType(Boolean?) Then Return n <> 0
            Return n
        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            ' A Nullable(Of TEnum) target is unwrapped to TEnum. Nothing or a non-enum target
            ' gives Binding.DoNothing, so the source keeps its value.
            Dim t = If(Nullable.GetUnderlyingType(targetType), targetType)
            If value Is Nothing OrElse Not t.IsEnum Then Return Binding.DoNothing
            ' A Boolean becomes 1 or 0 before the conversion to the enum. A checked box (True)
            ' therefore gives the member whose value is 1, and a number is converted as it is.
            Return [Enum].ToObject(t, If(TypeOf value Is Boolean, If(CBool(value), 1, 0), System.Convert.ToInt32(value, culture)))
        End Function

    End Class

End Namespace

''' <summary>
''' The text box of a name, read only unless Escribible.
''' </summary>
Public Class TextBoxName
    Inherits TextBox

    ''' <summary>
    ''' The default True keeps the box writable. The callback turns IsReadOnly on only when
    ''' Escribible becomes False, and back off when it returns to True.
    ''' </summary>
    Public Shared ReadOnly EscribibleProperty As DependencyProperty = DependencyProperty.Register(NameOf(Escribible), GetType(Boolean), GetType(TextBoxName),
        New FrameworkPropertyMetadata(True, Sub(d, e) DirectCast(d, TextBoxName).IsReadOnly = Not CBool(e.NewValue)))

    Public Sub New()
        ' A local value, so it wins over a MinWidth set by a style.
        MinWidth = 200
    End Sub

    Public Property Escribible As Boolean
        Get
            Return GetValue(EscribibleProperty)
        End Get
        Set(value As Boolean)
            SetValue(EscribibleProperty, value)
        End Set
    End Property

End Class

''' <summary>
''' The data type of a value, typed or chosen among the SQL types.
''' </summary>
Public Class ControlDatatype
    Inherits ComboBox

    Public Sub New()
        IsEditable = True
        MinWidth = 150
        ' The list offers the names of SqlDbType. Because the box is editable, a typed text that
        ' is not one of them is kept as the Text.
        ItemsSource = [Enum].GetNames(GetType(SqlDbType))
    End Sub

End Class

''' <summary>
''' The text of an expression, and a button that edits it in <see cref="RestApi.PanelExpressionEditor"/>
''' with the fields of the catalog.
''' </summary>
Public Class ExpressionEditor
    Inherits DockPanel

    ''' <summary>
    ''' Two-way by default, so an edited expression reaches the bound source.
    ''' </summary>
    Public Shared ReadOnly ExpressionRenreVoProperty As DependencyProperty = DependencyProperty.Register(NameOf(ExpressionRenreVo), GetType(String), GetType(ExpressionEditor), New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault))
    Public Shared ReadOnly CatalogProviderProperty As DependencyProperty = DependencyProperty.Register(NameOf(CatalogProvider), GetType(ICommonCatalog), GetType(ExpressionEditor))

    Public Sub New()
        Dim boton As New Button With {.Content = "...", .MinWidth = 24, .VerticalAlignment = VerticalAlignment.Top}
        ' Opens the editor with the current text and the catalog, then puts whatever Show returns
        ' into ExpressionRenreVo. The text box follows through its binding.
        AddHandler boton.Click, Sub() ExpressionRenreVo = RestApi.PanelExpressionEditor.Show(ExpressionRenreVo, CatalogProvider)
        ' The button is added first and docked right, so the text box, added last, fills the
        ' remaining space (LastChildFill).
        SetDock(boton, Dock.Right)
        Children.Add(boton)
        Dim texto As New TextBox With {.AcceptsReturn = True, .TextWrapping = TextWrapping.Wrap, .VerticalScrollBarVisibility = ScrollBarVisibility.Auto}
        ' Source = Me binds to this panel, not to the DataContext it inherits. TwoWay with
        ' PropertyChanged updates the property on each keystroke.
        texto.SetBinding(TextBox.TextProperty, New Binding(NameOf(ExpressionRenreVo)) With {.Source = Me, .Mode = BindingMode.TwoWay, .UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged})
        Children.Add(texto)
    End Sub

    Public Property ExpressionRenreVo As String
        Get
            Return GetValue(ExpressionRenreVoProperty)
        End Get
        Set(value As String)
            SetValue(ExpressionRenreVoProperty, value)
        End Set
    End Property

    Public Property CatalogProvider As ICommonCatalog
        Get
            Return GetValue(CatalogProviderProperty)
        End Get
        Set(value As ICommonCatalog)
            SetValue(CatalogProviderProperty, value)
        End Set
    End Property

End Class

Namespace Controls

    ''' <summary>
    ''' A tool bar of the panels.
    ''' </summary>
    Public Class SydadexToolBar
        Inherits ToolBar
    End Class

    ''' <summary>
    ''' A button that edits a formula (ReceptorTexto) in <see cref="RestApi.PanelExpressionEditor"/>
    ''' with the fields of the catalog.
    ''' </summary>
    Public Class SydadexButtonFormulaEditor
        Inherits Button

        ''' <summary>
        ''' Two-way by default, so the formula chosen in the editor is written back to the bound
        ''' text.
        ''' </summary>
        Public Shared ReadOnly ReceptorTextoProperty As DependencyProperty = DependencyProperty.Register(NameOf(ReceptorTexto), GetType(String), GetType(SydadexButtonFormulaEditor), New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault))
        Public Shared ReadOnly CatalogProperty As DependencyProperty = DependencyProperty.Register(NameOf(Catalog), GetType(ICommonCatalog), GetType(SydadexButtonFormulaEditor))

        Public Sub New()
            Content = "ƒx"
        End Sub

        Public Property ReceptorTexto As String
            Get
                Return GetValue(ReceptorTextoProperty)
            End Get
            Set(value As String)
                SetValue(ReceptorTextoProperty, value)
            End Set
        End Property

        Public Property Catalog As ICommonCatalog
            Get
                Return GetValue(CatalogProperty)
            End Get
            Set(value As ICommonCatalog)
                SetValue(CatalogProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' The formula may use functions (not only fields).
        ''' </summary>
        Public Property AceptaFunciones As Boolean

        Protected Overrides Sub OnClick()
            MyBase.OnClick()
            ' The base OnClick runs first, raising Click and any Command. Then the editor opens
            ' with the current formula, and its result replaces ReceptorTexto.
            ReceptorTexto = RestApi.PanelExpressionEditor.Show(ReceptorTexto, Catalog)
        End Sub

    End Class

End Namespace

Namespace Converters

    ''' <summary>
    ''' The values of an enum ({EnumValues {x:Type T}}).
    ''' </summary>
    Public Class EnumValues
        Inherits MarkupExtension

        Public Sub New()
        End Sub

        Public Sub New(enumType As Type)
            Me.EnumType = enumType
        End Sub

        Public Property EnumType As Type

        ''' <summary>
        ''' Unlike EnumSource, returns the raw array of values with no descriptions. A type that is
        ''' not an enum makes GetValues throw.
        ''' </summary>
        Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object
            Return If(EnumType Is Nothing, Nothing, [Enum].GetValues(EnumType))
        End Function

    End Class

End Namespace

Namespace Controls

    ''' <summary>
    ''' The rows a query returns, run on the engine context or else on the connection
    ''' (<see cref="Actualizar"/>), at most MaxRows when it is set.
    ''' </summary>
    Public Class ControlVerValoresTabla
        Inherits DataGrid

        Public Shared ReadOnly RenreVoProperty As DependencyProperty = DependencyProperty.Register(NameOf(RenreVo), GetType(String), GetType(ControlVerValoresTabla))
        Public Shared ReadOnly ConnectionProperty As DependencyProperty = DependencyProperty.Register(NameOf(Connection), GetType(IDataSource), GetType(ControlVerValoresTabla))
        Public Shared ReadOnly EngineContextProperty As DependencyProperty = DependencyProperty.Register(NameOf(EngineContext), GetType(EngineContext), GetType(ControlVerValoresTabla))
        ''' <summary>
        ''' The default 0 means no limit on the rows shown.
        ''' </summary>
        Public Shared ReadOnly MaxRowsProperty As DependencyProperty = DependencyProperty.Register(NameOf(MaxRows), GetType(Integer), GetType(ControlVerValoresTabla))

        Public Sub New()
            IsReadOnly = True
            ' Columns are generated from the DataTable's columns, so each query decides its own
            ' columns.
            AutoGenerateColumns = True
            SelectionMode = DataGridSelectionMode.Single
        End Sub

        Public Property RenreVo As String
            Get
                Return GetValue(RenreVoProperty)
            End Get
            Set(value As String)
                SetValue(RenreVoProperty, value)
            End Set
        End Property

        Public Property Connection As IDataSource
            Get
                Return GetValue(ConnectionProperty)
            End Get
            Set(value As IDataSource)
                SetValue(ConnectionProperty, value)
            End Set
        End Property

        Public Property EngineContext As EngineContext
            Get
                Return GetValue(EngineContextProperty)
            End Get
            Set(value As EngineContext)
                SetValue(EngineContextProperty, value)
            End Set
        End Property

        Public Property MaxRows As Integer
            Get
                Return GetValue(MaxRowsProperty)
            End Get
            Set(value As Integer)
                SetValue(MaxRowsProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' Runs the query again and shows its rows.
        ''' </summary>
        Public Sub Actualizar()
            ' An empty or Nothing query clears the grid and runs nothing.
            If String.IsNullOrEmpty(RenreVo) Then
                ItemsSource = Nothing
                Return
            End If
            ' The dependency properties are read into locals here. The function passed to
            ' ExecuteLongFunction then touches only these locals, since WPF lets a dependency
            ' property be read only on the control's thread.
            Dim sql = RenreVo
            Dim engine = EngineContext
            Dim conn = Connection
            ' When both are set, the engine context is used and the connection is ignored.
            Dim dt = SydadexApplication.ExecuteLongFunction(Function() If(engine IsNot Nothing, sql.ExecuteQuery(engine), conn.ExecuteQuery(sql)))
            ' The whole result is fetched and then trimmed. With 1200 rows and MaxRows 1000, the
            ' loop removes indexes 1199 down to 1000, keeping rows 0 to 999. Going backwards keeps
            ' the remaining indexes valid while rows are removed.
            If MaxRows > 0 AndAlso dt.Rows.Count > MaxRows Then
                For i = dt.Rows.Count - 1 To MaxRows Step -1
                    dt.Rows.RemoveAt(i)
                Next
            End If
            ' DefaultView gives the grid a bindable view of the table.
            ItemsSource = dt.DefaultView
        End Sub

    End Class

End Namespace

Namespace Controls

    ''' <summary>
    ''' The profile of a field of a table (or subquery): each value and how many rows have it.
    ''' </summary>
    Public Class ControlFieldValues
        Inherits ControlVerValoresTabla

        ''' <summary>
        ''' Each of the four properties rebuilds the query text through OnChanged.
        ''' </summary>
        Public Shared ReadOnly TableProperty As DependencyProperty = DependencyProperty.Register(NameOf(Table), GetType(String), GetType(ControlFieldValues), New FrameworkPropertyMetadata(Nothing, AddressOf OnChanged))
        Public Shared ReadOnly SubqueryProperty As DependencyProperty = DependencyProperty.Register(NameOf(Subquery), GetType(String), GetType(ControlFieldValues), New FrameworkPropertyMetadata(Nothing, AddressOf OnChanged))
        Public Shared ReadOnly FieldProperty As DependencyProperty = DependencyProperty.Register(NameOf(Field), GetType(String), GetType(ControlFieldValues), New FrameworkPropertyMetadata(Nothing, AddressOf OnChanged))
        Public Shared ReadOnly ContextProperty As DependencyProperty = DependencyProperty.Register(NameOf(Context), GetType(EngineContext), GetType(ControlFieldValues), New FrameworkPropertyMetadata(Nothing, AddressOf OnChanged))

        Public Sub New()
            ' The query runs on Loaded. OnChanged only rebuilds its text, so a change after
            ' loading is shown at the next Actualizar call.
            AddHandler Loaded, Sub() Actualizar()
        End Sub

        Public Property Table As String
            Get
                Return GetValue(TableProperty)
            End Get
            Set(value As String)
                SetValue(TableProperty, value)
            End Set
        End Property

        Public Property Subquery As String
            Get
                Return GetValue(SubqueryProperty)
            End Get
            Set(value As String)
                SetValue(SubqueryProperty, value)
            End Set
        End Property

        Public Property Field As String
            Get
                Return GetValue(FieldProperty)
            End Get
            Set(value As String)
                SetValue(FieldProperty, value)
            End Set
        End Property

        Public Property Context As EngineContext
            Get
                Return GetValue(ContextProperty)
            End Get
            Set(value As EngineContext)
                SetValue(ContextProperty, value)
            End Set
        End Property

        Private Shared Sub OnChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
            Dim c = DirectCast(d, ControlFieldValues)
            ' Context is copied into the base EngineContext on every change, so the query runs on
            ' it when set.
            c.EngineContext = c.Context
            ' Needs a field and either a table or a subquery. Otherwise the text is Nothing, and
            ' Actualizar then clears the grid.
            If String.IsNullOrEmpty(c.Field) OrElse (String.IsNullOrEmpty(c.Table) AndAlso String.IsNullOrEmpty(c.Subquery)) Then
                c.RenreVo = Nothing
            Else
                ' A subquery takes precedence over the table and is wrapped as a derived table
                ' aliased T.
                Dim origen = If(String.IsNullOrEmpty(c.Subquery), c.Table, $"({c.Subquery}) T")
                ' For Field "Pais" and Table "Clientes", this gives SELECT Pais, COUNT(*) FROM
                ' Clientes GROUP BY Pais ORDER BY 2 DESC, which lists the most frequent values
                ' first.
                c.RenreVo = $"SELECT {c.Field}, COUNT(*) FROM {origen} GROUP BY {c.Field} ORDER BY 2 DESC"
            End If
        End Sub

    End Class

End Namespace

''' <summary>
''' The text box of a location (its localizator).
''' </summary>
Public Class TextBoxLocalizator
    Inherits TextBox

    ''' <summary>
    ''' A change of the property writes Text. The TextChanged handler then finds the two equal and
    ''' sets nothing, so the pair does not loop.
    ''' </summary>
    Public Shared ReadOnly LocalizatorProperty As DependencyProperty = DependencyProperty.Register(NameOf(Localizator), GetType(String), GetType(TextBoxLocalizator),
        New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, Sub(d, e) DirectCast(d, TextBoxLocalizator).Text = CStr(e.NewValue)))

    Public Sub New()
        ' Copies typed text into Localizator only when it differs, which stops the round trip
        ' through the callback above.
        AddHandler TextChanged, Sub() If Localizator <> Text Then Localizator = Text
    End Sub

    Public Property Localizator As String
        Get
            Return GetValue(LocalizatorProperty)
        End Get
        Set(value As String)
            SetValue(LocalizatorProperty, value)
        End Set
    End Property

End Class
