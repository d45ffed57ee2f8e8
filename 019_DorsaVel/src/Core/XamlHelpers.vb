Imports System.Globalization
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Input
Imports System.Windows.Markup

''' <summary>
''' A value of an enum for a list: its description (Key) and the value.
''' </summary>
Public Class EnumSourceItem
    Public Sub New(key As String, value As Object)
        Me.Key = key
        Me.Value = value
    End Sub
    Public ReadOnly Property Key As String
    Public ReadOnly Property Value As Object
    Public Overrides Function ToString() As String
        Return Value?.ToString
    End Function
End Class

''' <summary>
''' The values of an enum, as the items of a list ({EnumSource {x:Type T}}).
''' </summary>
Public Class EnumSource
    Inherits MarkupExtension

    Public Sub New()
    End Sub

    Public Sub New(enumType As Type)
        Me.EnumType = enumType
    End Sub

    Public Property EnumType As Type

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

    Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object
        Return Me
    End Function

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Return If(TypeOf value Is Boolean AndAlso CBool(value), Visibility.Visible, Visibility.Collapsed)
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return TypeOf value Is Visibility AndAlso CType(value, Visibility) = Visibility.Visible
    End Function

End Class

''' <summary>
''' Runs the command when the key is pressed in the element it is attached to.
''' </summary>
Public Class KeyDownCommandBehavior
    Inherits DevExpress.Mvvm.UI.Interactivity.Behavior(Of UIElement)

    Public Shared ReadOnly CommandProperty As DependencyProperty = DependencyProperty.Register(NameOf(Command), GetType(ICommand), GetType(KeyDownCommandBehavior))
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
        AddHandler AssociatedObject.KeyDown, AddressOf OnKeyDown
    End Sub

    Protected Overrides Sub OnDetaching()
        RemoveHandler AssociatedObject.KeyDown, AddressOf OnKeyDown
        MyBase.OnDetaching()
    End Sub

    Private Sub OnKeyDown(sender As Object, e As KeyEventArgs)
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

    Public Shared ReadOnly PasswordProperty As DependencyProperty = DependencyProperty.Register(NameOf(Password), GetType(String), GetType(Contraseña),
        New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, AddressOf OnPasswordChanged))

    Private ReadOnly Box As New PasswordBox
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
        If Not c.Updating Then c.Box.Password = If(CStr(e.NewValue), "")
    End Sub

End Class

''' <summary>
''' A text box under its name.
''' </summary>
Public Class SydadexVerticalTextBox
    Inherits Control

    Public Shared ReadOnly TextProperty As DependencyProperty = DependencyProperty.Register(NameOf(Text), GetType(String), GetType(SydadexVerticalTextBox), New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault))
    Public Shared ReadOnly DisplayNameProperty As DependencyProperty = DependencyProperty.Register(NameOf(DisplayName), GetType(String), GetType(SydadexVerticalTextBox))

    Shared Sub New()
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

        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
            If value Is Nothing Then Return Nothing
            Dim n = System.Convert.ToInt32(value, culture)
            If targetType Is GetType(Boolean) OrElse targetType Is GetType(Boolean?) Then Return n <> 0
            Return n
        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            Dim t = If(Nullable.GetUnderlyingType(targetType), targetType)
            If value Is Nothing OrElse Not t.IsEnum Then Return Binding.DoNothing
            Return [Enum].ToObject(t, If(TypeOf value Is Boolean, If(CBool(value), 1, 0), System.Convert.ToInt32(value, culture)))
        End Function

    End Class

End Namespace
