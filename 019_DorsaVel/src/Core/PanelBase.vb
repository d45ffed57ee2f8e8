Imports System.Collections.ObjectModel
Imports System.Windows.Controls
Imports System.Windows.Markup
Imports DevExpress.Xpf.Ribbon

Namespace Paneles

    ''' <summary>
    ''' The result of a dialog: whether it was accepted, and the value it gave.
    ''' </summary>
    Public Class PanelResult(Of T)
        Public Sub New(value As T, isAccepted As Boolean)
            Me.Value = value
            Me.IsAccepted = isAccepted
        End Sub
        Public ReadOnly Property Value As T
        Public ReadOnly Property IsAccepted As Boolean
        Public Shared Function Cancelled() As PanelResult(Of T)
            Return New PanelResult(Of T)(Nothing, False)
        End Function
    End Class

    ''' <summary>
    ''' Base of the screens that a <see cref="VentanaBase"/> shows: the content, the ribbon pages the
    ''' window puts above it, the size it opens with and its accept/cancel buttons. Children of the
    ''' XAML that are ribbon pages go to the ribbon; the other one is the content.
    ''' </summary>
    <ContentProperty("Items")>
    Public Class PanelBase
        Inherits UserControl

        ''' <summary>
        ''' Marks a property whose change does not make the panel count as modified.
        ''' </summary>
        <AttributeUsage(AttributeTargets.Property)>
        Public Class EvitarModificado
            Inherits Attribute
        End Class

        Public Sub New()
            Me.New(Nothing)
        End Sub

        Public Sub New(titulo As String)
            Me.New(titulo, Nothing)
        End Sub

        Public Sub New(titulo As String, helpKey As String)
            Me.Titulo = titulo
            Me.HelpKey = helpKey
            AddHandler Items.CollectionChanged, Sub(s, e) OnItemsChanged()
        End Sub

        Public Property Titulo As String
        ''' <summary>
        ''' The help topic of the panel.
        ''' </summary>
        Public Property HelpKey As String

        ''' <summary>
        ''' The size the window opens with; when empty it takes the size of the content.
        ''' </summary>
        Public Property StartSize As Size = Size.Empty
        Public Property IsHeightSizable As Boolean = True
        Public Property IsWidthSizable As Boolean = True
        Public Property AcceptIconVisible As Boolean = True
        Public Property MostrarBtnAceptar As Boolean = True
        Public Property MostrarBtnCancelar As Boolean = True
        ''' <summary>
        ''' The accept button only closes the window: <see cref="GuardarCambios"/> isn't called.
        ''' </summary>
        Public Property BtnAceptarSoloCierra As Boolean
        ''' <summary>
        ''' The window closes without asking to save the changes.
        ''' </summary>
        Public Property CerrarSinPreguntar As Boolean

        Public Property AcceptVisibility As Visibility
            Get
                Return If(MostrarBtnAceptar, Visibility.Visible, Visibility.Collapsed)
            End Get
            Set(value As Visibility)
                MostrarBtnAceptar = value = Visibility.Visible
            End Set
        End Property

        Public Property CancelVisibility As Visibility
            Get
                Return If(MostrarBtnCancelar, Visibility.Visible, Visibility.Collapsed)
            End Get
            Set(value As Visibility)
                MostrarBtnCancelar = value = Visibility.Visible
            End Set
        End Property

        Public Property SizeToContent As SizeToContent = SizeToContent.Manual

        ''' <summary>
        ''' The location the panel edits, as text (PanelCustomLocation binds it to its own).
        ''' </summary>
        Public Shared ReadOnly LocalizatorProperty As DependencyProperty = DependencyProperty.Register(NameOf(Localizator), GetType(String), GetType(PanelBase))
        Public Property Localizator As String
            Get
                Return CStr(GetValue(LocalizatorProperty))
            End Get
            Set(value As String)
                SetValue(LocalizatorProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' The view model that <see cref="EstablecerViewModel"/> made, or that the panel sets.
        ''' </summary>
        Public Property ViewModelClon As Clon

        ''' <summary>
        ''' The binding source the panel made of itself (New Clon(Me)).
        ''' </summary>
        Public Property Clon As Clon

        ''' <summary>
        ''' The XAML children: ribbon pages and the content.
        ''' </summary>
        Public ReadOnly Property Items As New ObservableCollection(Of Object)

        Public ReadOnly Property RibbonPages As New ObservableCollection(Of RibbonPage)
        Public ReadOnly Property RibbonPageGroups As New ObservableCollection(Of RibbonPageGroup)

        ''' <summary>
        ''' A ribbon page (or a whole ribbon) given as a property element.
        ''' </summary>
        Public Property RibbonGroupArea As Object
            Get
                Return RibbonPages.FirstOrDefault
            End Get
            Set(value As Object)
                AddRibbon(value)
            End Set
        End Property

        Public Property Ribbon As Object
            Get
                Return RibbonGroupArea
            End Get
            Set(value As Object)
                AddRibbon(value)
            End Set
        End Property

        Public Property RibbonContent As Object
            Get
                Return RibbonGroupArea
            End Get
            Set(value As Object)
                AddRibbon(value)
            End Set
        End Property

        ''' <summary>
        ''' The content of the panel, also given as View, DockLayout or as a plain child.
        ''' </summary>
        Public Property MainContent As Object
            Get
                Return Content
            End Get
            Set(value As Object)
                Content = value
            End Set
        End Property

        Public Property View As Object
            Get
                Return Content
            End Get
            Set(value As Object)
                Content = value
            End Set
        End Property

        Public Property DockLayout As Object
            Get
                Return Content
            End Get
            Set(value As Object)
                Content = value
            End Set
        End Property

        Private Sub AddRibbon(value As Object)
            If TypeOf value Is RibbonPage Then
                RibbonPages.Add(value)
            ElseIf TypeOf value Is RibbonControl Then
                For Each p In DirectCast(value, RibbonControl).Items.OfType(Of RibbonPage)()
                    RibbonPages.Add(p)
                Next
            ElseIf TypeOf value Is RibbonPageGroup Then
                RibbonPageGroups.Add(value)
            End If
        End Sub

        ''' <summary>
        ''' The ribbon children go to the ribbon; the others are the content (stacked when several).
        ''' </summary>
        Private Sub OnItemsChanged()
            RibbonPages.Clear()
            Dim contenido As New List(Of Object)
            For Each i In Items
                If TypeOf i Is RibbonPage OrElse TypeOf i Is RibbonControl OrElse TypeOf i Is RibbonPageGroup Then
                    AddRibbon(i)
                Else
                    contenido.Add(i)
                End If
            Next
            Pila?.Children.Clear()
            If contenido.Count = 1 Then
                Content = contenido(0)
            ElseIf contenido.Count > 1 Then
                If Pila Is Nothing Then Pila = New StackPanel
                Content = Pila
                For Each c In contenido.OfType(Of UIElement)
                    Pila.Children.Add(c)
                Next
            End If
        End Sub
        Private Pila As StackPanel

        ''' <summary>
        ''' The window that shows the panel.
        ''' </summary>
        Public ReadOnly Property Ventana As VentanaBase
            Get
                Return TryCast(Window.GetWindow(Me), VentanaBase)
            End Get
        End Property

        ''' <summary>
        ''' Binds the panel to a model: its <see cref="ModelProperty"/> properties are loaded from the
        ''' model, and the default <see cref="GuardarCambios"/> writes them back.
        ''' </summary>
        ''' <param name="clonar">The values are copies, so the model doesn't change before the panel is accepted.</param>
        Public Sub EstablecerViewModel(model As Object, Optional clonar As Boolean = True)
            ViewModelClon = New ViewModelClon(Of Object)(model, Me, clonar)
            DataContext = ViewModelClon
        End Sub

        ''' <summary>
        ''' Saves what the panel edits; False keeps the window open.
        ''' </summary>
        Public Overridable Function GuardarCambios() As Boolean
            TryCast(ViewModelClon, IViewModel)?.SaveModel()
            Return True
        End Function

        ''' <summary>
        ''' True when a model property was changed and not saved.
        ''' </summary>
        Public Overridable Property Modificado As Boolean
            Get
                Dim vm = TryCast(ViewModelClon, ViewModelClon(Of Object))
                Return _Modificado OrElse (vm IsNot Nothing AndAlso vm.Modificado)
            End Get
            Set(value As Boolean)
                _Modificado = value
            End Set
        End Property
        Private _Modificado As Boolean

        ''' <summary>
        ''' Called when the window closes, accepted or not.
        ''' </summary>
        Public Overridable Sub OnClose()
        End Sub

        Public Sub NotifySomePropertiesMightHaveChanged()
            TryCast(DataContext, Clon)?.NotifySomePropertiesMightHaveChanged()
        End Sub

        Public Sub NotifySomePropertiesMightHaveChanged(element As FrameworkElement)
            Controls.ExtensionesDeControl.NotifySomePropertiesMightHaveChanged(element)
        End Sub

        ''' <summary>
        ''' Accepts the panel as its accept button does.
        ''' </summary>
        Public Sub Aceptar()
            Ventana?.Aceptar()
        End Sub

        Public Sub Close()
            Ventana?.Close()
        End Sub

        ''' <summary>
        ''' Shows the panel in a modal window; True when it was accepted.
        ''' </summary>
        Public Function ShowDialog() As Boolean
            Return VentanaBase.MostrarVentana(Me)
        End Function

        Protected Shared Function MostrarVentana(panel As PanelBase) As Boolean
            Return VentanaBase.MostrarVentana(panel)
        End Function

    End Class

End Namespace
