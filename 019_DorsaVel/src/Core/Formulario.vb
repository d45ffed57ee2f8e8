' Form fields and icon buttons whose looks come from XAML templates parsed at run time. Formulario
' stacks the fields. Each EntradaBase field gets, from Plantilla, a label on the left bound to
' Titulo and a value control bound back to its own dependency properties through RelativeSource
' TemplatedParent. Each subclass installs its template once, in its shared constructor, by
' overriding the default of TemplateProperty. Enumerar feeds enum values to EntradaCombo's list.
' BotonIcono and RibbonButtonIcono resolve an icon from either an image or a resource key, and
' forward Comando to the inherited Command.
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Markup
Imports System.Windows.Media

Namespace Controls

    ''' <summary>
    ''' A form: its fields (Entrada*) one under another.
    ''' </summary>
    Public Class Formulario
        Inherits StackPanel
    End Class

    ''' <summary>
    ''' A field of a <see cref="Formulario"/>: its title (Titulo) and its value (Valor).
    ''' </summary>
    Public MustInherit Class EntradaBase
        Inherits Control

        Public Shared ReadOnly TituloProperty As DependencyProperty = DependencyProperty.Register(NameOf(Titulo), GetType(String), GetType(EntradaBase))
        ''' <summary>
        ''' Valor binds two-way by default, so a binding to Valor written in XAML writes edits back
        ''' without Mode=TwoWay.
        ''' </summary>
        Public Shared ReadOnly ValorProperty As DependencyProperty = DependencyProperty.Register(NameOf(Valor), GetType(Object), GetType(EntradaBase), New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault))

        ''' <summary>
        ''' campo is the value control's XAML and goes after the docked label; as the DockPanel's
        ''' last child it fills the remaining width. The label's MinWidth of 130 lines up the values
        ''' of stacked fields.
        ''' </summary>
        Protected Shared Function Plantilla(campo As String) As ControlTemplate
            Return ParseTemplate("<DockPanel Margin=""0,3""><Label DockPanel.Dock=""Left"" MinWidth=""130"" Content=""{Binding Titulo, RelativeSource={RelativeSource TemplatedParent}}""/>" & campo & "</DockPanel>")
        End Function

        Public Property Titulo As String
            Get
                Return GetValue(TituloProperty)
            End Get
            Set(value As String)
                SetValue(TituloProperty, value)
            End Set
        End Property

        Public Property Valor As Object
            Get
                Return GetValue(ValorProperty)
            End Get
            Set(value As Object)
                SetValue(ValorProperty, value)
            End Set
        End Property

    End Class

    ''' <summary>
    ''' An editable text field.
    ''' </summary>
    Public Class EntradaEditNoBinded
        Inherits EntradaBase
        ''' <summary>
        ''' The shared constructor runs before the first instance, so every EntradaEditNoBinded
        ''' starts with this template. UpdateSourceTrigger=PropertyChanged pushes each keystroke
        ''' into Valor rather than waiting for focus to leave.
        ''' </summary>
        Shared Sub New()
            TemplateProperty.OverrideMetadata(GetType(EntradaEditNoBinded), New FrameworkPropertyMetadata(Plantilla(
                "<TextBox Text=""{Binding Valor, RelativeSource={RelativeSource TemplatedParent}, UpdateSourceTrigger=PropertyChanged}""/>")))
        End Sub
    End Class

    ''' <summary>
    ''' A read-only text field.
    ''' </summary>
    Public Class EntradaNoBinded
        Inherits EntradaBase
        ''' <summary>
        ''' The TextBlock only displays Valor; nothing in this template writes back to it.
        ''' </summary>
        Shared Sub New()
            TemplateProperty.OverrideMetadata(GetType(EntradaNoBinded), New FrameworkPropertyMetadata(Plantilla(
                "<TextBlock VerticalAlignment=""Center"" Text=""{Binding Valor, RelativeSource={RelativeSource TemplatedParent}}""/>")))
        End Sub
    End Class

    ''' <summary>
    ''' A password field.
    ''' </summary>
    Public Class EntradaPassword
        Inherits EntradaBase
        ''' <summary>
        ''' Contraseña lives in the DorsaVel assembly, so the parsed XAML declares that namespace
        ''' itself. The binding gives no Mode, so how Password flows back depends on Contraseña's
        ''' own property metadata.
        ''' </summary>
        Shared Sub New()
            TemplateProperty.OverrideMetadata(GetType(EntradaPassword), New FrameworkPropertyMetadata(Plantilla(
                "<Contraseña xmlns=""clr-namespace:DorsaVel;assembly=DorsaVel"" Password=""{Binding Valor, RelativeSource={RelativeSource TemplatedParent}}""/>")))
        End Sub
    End Class

    ''' <summary>
    ''' A field that chooses one of a list of values (ValorEnum among ListaValores).
    ''' </summary>
    Public Class EntradaCombo
        Inherits EntradaBase

        ''' <summary>
        ''' The combo's choice is held in ValorEnum, not in the inherited Valor. ValorEnum binds
        ''' two-way by default so the choice reaches its bound source.
        ''' </summary>
        Public Shared ReadOnly ValorEnumProperty As DependencyProperty = DependencyProperty.Register(NameOf(ValorEnum), GetType(Object), GetType(EntradaCombo), New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault))
        ''' <summary>
        ''' Any IEnumerable works as the list, for example the array that Enumerar provides.
        ''' </summary>
        Public Shared ReadOnly ListaValoresProperty As DependencyProperty = DependencyProperty.Register(NameOf(ListaValores), GetType(IEnumerable), GetType(EntradaCombo))

        Shared Sub New()
            ' ComboBox.SelectedItem binds two-way by default, so picking an item sets ValorEnum,
            ' and setting ValorEnum selects the matching item of ListaValores.
            TemplateProperty.OverrideMetadata(GetType(EntradaCombo), New FrameworkPropertyMetadata(Plantilla(
                "<ComboBox ItemsSource=""{Binding ListaValores, RelativeSource={RelativeSource TemplatedParent}}"" SelectedItem=""{Binding ValorEnum, RelativeSource={RelativeSource TemplatedParent}}""/>")))
        End Sub

        Public Property ValorEnum As Object
            Get
                Return GetValue(ValorEnumProperty)
            End Get
            Set(value As Object)
                SetValue(ValorEnumProperty, value)
            End Set
        End Property

        Public Property ListaValores As IEnumerable
            Get
                Return GetValue(ListaValoresProperty)
            End Get
            Set(value As IEnumerable)
                SetValue(ListaValoresProperty, value)
            End Set
        End Property

    End Class

    ''' <summary>
    ''' The values of an enum ({Enumerar {x:Type T}}).
    ''' </summary>
    Public Class Enumerar
        Inherits MarkupExtension

        ''' <summary>
        ''' The parameterless constructor allows the property form {Enumerar Tipo={x:Type T}}.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' The positional argument of {Enumerar {x:Type T}} lands here.
        ''' </summary>
        Public Sub New(tipo As Type)
            Me.Tipo = tipo
        End Sub

        Public Property Tipo As Type

        Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object
            ' Without a Tipo this gives Nothing, which leaves an empty list; a Tipo that is not an
            ' enum makes Enum.GetValues throw ArgumentException.
            Return If(Tipo Is Nothing, Nothing, [Enum].GetValues(Tipo))
        End Function

    End Class

    ''' <summary>
    ''' A button with an image over its title.
    ''' </summary>
    Public Class DatosEncabezadoConImagen
        Inherits Button

        Public Shared ReadOnly TituloProperty As DependencyProperty = DependencyProperty.Register(NameOf(Titulo), GetType(String), GetType(DatosEncabezadoConImagen))
        Public Shared ReadOnly ImagenProperty As DependencyProperty = DependencyProperty.Register(NameOf(Imagen), GetType(ImageSource), GetType(DatosEncabezadoConImagen))

        Shared Sub New()
            ' The transparent background makes the whole panel, gaps included, take clicks; a
            ' panel with no background is not hit-testable. The image is fixed at 32 by 32 above a
            ' centred title.
            TemplateProperty.OverrideMetadata(GetType(DatosEncabezadoConImagen), New FrameworkPropertyMetadata(ParseTemplate(
                "<StackPanel Background=""Transparent""><Image Width=""32"" Height=""32"" Source=""{Binding Imagen, RelativeSource={RelativeSource TemplatedParent}}""/>" &
                "<TextBlock HorizontalAlignment=""Center"" Text=""{Binding Titulo, RelativeSource={RelativeSource TemplatedParent}}""/></StackPanel>")))
        End Sub

        Public Property Titulo As String
            Get
                Return GetValue(TituloProperty)
            End Get
            Set(value As String)
                SetValue(TituloProperty, value)
            End Set
        End Property

        Public Property Imagen As ImageSource
            Get
                Return GetValue(ImagenProperty)
            End Get
            Set(value As ImageSource)
                SetValue(ImagenProperty, value)
            End Set
        End Property

    End Class

    ''' <summary>
    ''' A button with an icon (an image, or the key of an image resource) and a text, that runs Comando.
    ''' </summary>
    Public Class BotonIcono
        Inherits Button

        Public Shared ReadOnly TextoProperty As DependencyProperty = DependencyProperty.Register(NameOf(Texto), GetType(String), GetType(BotonIcono))
        Public Shared ReadOnly IconoProperty As DependencyProperty = DependencyProperty.Register(NameOf(Icono), GetType(Object), GetType(BotonIcono))
        ''' <summary>
        ''' The change callback copies each new Comando into Button.Command, so Comando acts as a
        ''' bindable alias. Setting Command directly does not update Comando.
        ''' </summary>
        Public Shared ReadOnly ComandoProperty As DependencyProperty = DependencyProperty.Register(NameOf(Comando), GetType(ICommand), GetType(BotonIcono), New FrameworkPropertyMetadata(Nothing, Sub(d, e) DirectCast(d, BotonIcono).Command = e.NewValue))

        Shared Sub New()
            ' The image binds to IconoImagen, the resolved form of Icono, instead of to Icono
            ' itself, because Icono may be a key rather than an image.
            TemplateProperty.OverrideMetadata(GetType(BotonIcono), New FrameworkPropertyMetadata(ParseTemplate(
                "<StackPanel Orientation=""Horizontal"" Background=""Transparent""><Image Width=""16"" Height=""16"" Margin=""0,0,3,0"" Source=""{Binding IconoImagen, RelativeSource={RelativeSource TemplatedParent}}""/>" &
                "<TextBlock VerticalAlignment=""Center"" Text=""{Binding Texto, RelativeSource={RelativeSource TemplatedParent}}""/></StackPanel>")))
        End Sub

        Public Property Texto As String
            Get
                Return GetValue(TextoProperty)
            End Get
            Set(value As String)
                SetValue(TextoProperty, value)
            End Set
        End Property

        Public Property Icono As Object
            Get
                Return GetValue(IconoProperty)
            End Get
            Set(value As Object)
                SetValue(IconoProperty, value)
            End Set
        End Property

        Public Property Comando As ICommand
            Get
                Return GetValue(ComandoProperty)
            End Get
            Set(value As ICommand)
                SetValue(ComandoProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' The image of Icono (looked up as a resource when it is a key).
        ''' </summary>
        Public ReadOnly Property IconoImagen As ImageSource
            Get
                ' An ImageSource is used as it is; any other value is treated as a resource key
                ' and searched from this element up to the application resources. A missing or
                ' non-image resource gives Nothing and an empty image. The Nothing check keeps a
                ' null key away from TryFindResource, which rejects it.
                Return If(TryCast(Icono, ImageSource), TryCast(If(Icono Is Nothing, Nothing, TryFindResource(Icono)), ImageSource))
            End Get
        End Property

    End Class

    ''' <summary>
    ''' A ribbon button with an icon (an image or the key of an image resource), a label and a command.
    ''' </summary>
    Public Class RibbonButtonIcono
        Inherits DevExpress.Xpf.Bars.BarButtonItem

        ''' <summary>
        ''' Etiqueta is copied into Content, which is the caption the bar item shows.
        ''' </summary>
        Public Shared ReadOnly EtiquetaProperty As DependencyProperty = DependencyProperty.Register(NameOf(Etiqueta), GetType(String), GetType(RibbonButtonIcono), New FrameworkPropertyMetadata(Nothing, Sub(d, e) DirectCast(d, RibbonButtonIcono).Content = e.NewValue))
        ''' <summary>
        ''' Every change of Icono recomputes LargeGlyph through UpdateGlyph.
        ''' </summary>
        Public Shared ReadOnly IconoProperty As DependencyProperty = DependencyProperty.Register(NameOf(Icono), GetType(Object), GetType(RibbonButtonIcono), New FrameworkPropertyMetadata(Nothing, Sub(d, e) DirectCast(d, RibbonButtonIcono).UpdateGlyph()))
        ''' <summary>
        ''' Comando is forwarded to Command, the same way BotonIcono does it.
        ''' </summary>
        Public Shared ReadOnly ComandoProperty As DependencyProperty = DependencyProperty.Register(NameOf(Comando), GetType(ICommand), GetType(RibbonButtonIcono), New FrameworkPropertyMetadata(Nothing, Sub(d, e) DirectCast(d, RibbonButtonIcono).Command = e.NewValue))

        Public Property Etiqueta As String
            Get
                Return GetValue(EtiquetaProperty)
            End Get
            Set(value As String)
                SetValue(EtiquetaProperty, value)
            End Set
        End Property

        Public Property Icono As Object
            Get
                Return GetValue(IconoProperty)
            End Get
            Set(value As Object)
                SetValue(IconoProperty, value)
            End Set
        End Property

        Public Property Comando As ICommand
            Get
                Return GetValue(ComandoProperty)
            End Get
            Set(value As ICommand)
                SetValue(ComandoProperty, value)
            End Set
        End Property

        Private Sub UpdateGlyph()
            ' This is the same image-or-key resolution as BotonIcono.IconoImagen, done at the
            ' moment Icono changes, so a key is looked up from wherever the item sits at that
            ' time. The result becomes only the large glyph.
            LargeGlyph = If(TryCast(Icono, ImageSource), TryCast(If(Icono Is Nothing, Nothing, TryFindResource(Icono)), ImageSource))
        End Sub

    End Class

End Namespace
