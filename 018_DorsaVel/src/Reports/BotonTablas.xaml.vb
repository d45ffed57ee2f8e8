' Defines ribbon split-check buttons that follow a shared PanelType dependency property, with each
' subclass naming the panel super types it stands for. Whenever PanelType changes, the button
' checks itself only if the new type's super type is in its set, and in that case it remembers the
' type and shows its image. Clicking the button runs Command, which restores that remembered type.
' CambiarPanelTypeCommand instead sets an explicit type, and that change flows back through the
' same callback.
Imports System.Collections.Generic
Imports System.Windows
Imports ValmeZo


Namespace Reports
    Public MustInherit Class BotonesPanelType
        Inherits DevExpress.Xpf.Bars.BarSplitCheckItem


        ''' <summary>
        ''' Holds the last panel type that matched this button's super types. It stays Nothing until
        ''' PanelType_Changed records a match.
        ''' </summary>
        Private _PreviousPanelType As PanelType? = Nothing
        ''' <summary>
        ''' Falls back to the default of the first listed super type before any match is recorded.
        ''' SuperTypes must therefore not be empty, or First throws.
        ''' </summary>
        Public ReadOnly Property PreViousPanelType As PanelType
            Get
                If Me._PreviousPanelType Is Nothing Then
                    Return SuperTypes.First.DefaultPanelType
                Else
                    Return Me._PreviousPanelType
                End If
            End Get
        End Property

        ''' <summary>
        ''' Syncs IsChecked with the current PanelType, then wires the click Command so it restores
        ''' the previous type.
        ''' </summary>
        Public Sub New()
            ComprobarChecked()
            Me.Command = New Comando(New Action(Of Object)(AddressOf SetPreviousPanelType))
        End Sub

        ''' <summary>
        ''' Every change goes through PanelType_Changed, which keeps IsChecked, the remembered type
        ''' and LargeGlyph in step.
        ''' </summary>
        Public Shared ReadOnly PanelTypeProperty As DependencyProperty = DependencyProperty.Register(NameOf(PanelType), GetType(PanelType), GetType(BotonesPanelType), New FrameworkPropertyMetadata(New PropertyChangedCallback(AddressOf PanelType_Changed)))
        Public Property PanelType As PanelType
            Get
                Return GetValue(PanelTypeProperty)
            End Get
            Set(value As PanelType)
                SetValue(PanelTypeProperty, value)
            End Set
        End Property
        ''' <summary>
        ''' A non-matching type only unchecks the button; the remembered type and glyph keep their
        ''' last matching values. For example, a bar button switched to a table type unchecks, and a
        ''' later click returns it to the last bar type.
        ''' </summary>
        Private Shared Sub PanelType_Changed(obj As DependencyObject, e As DependencyPropertyChangedEventArgs)
            Dim Bot As BotonesPanelType = obj
            Bot.ComprobarChecked()
            If Bot.Seleccionado Then
                Bot._PreviousPanelType = Bot.PanelType
                Bot.LargeGlyph = Bot.PanelType.Image
            End If
        End Sub
        Private Sub ComprobarChecked()
            Me.IsChecked = Seleccionado
        End Sub
        ''' <summary>
        ''' True when the current PanelType's super type is one of those this subclass lists.
        ''' </summary>
        Private ReadOnly Property Seleccionado As Boolean
            Get
                Return SuperTypes.Contains(PanelType.SuperType)
            End Get
        End Property
        ''' <summary>
        ''' Assigns a specific panel type passed as the command parameter; the change callback then
        ''' updates the check state.
        ''' </summary>
        Public Property CambiarPanelTypeCommand As New Comando(AddressOf CambiarPanelType)
        Private Sub CambiarPanelType(ct As PanelType)
            Me.PanelType = ct
        End Sub
        ''' <summary>
        ''' Takes no parameter, because the Action(Of Object) wrapper built in the constructor
        ''' discards the command argument.
        ''' </summary>
        Private Sub SetPreviousPanelType()
            Me.PanelType = PreViousPanelType
        End Sub
        ''' <summary>
        ''' Lists the super types this button represents; each override shown returns a single
        ''' value.
        ''' </summary>
        Protected MustOverride ReadOnly Property SuperTypes As IEnumerable(Of PanelSuperType)

    End Class
    Partial Public Class BotonGraficosAreas
        Inherits BotonesPanelType
        Public Sub New()
            InitializeComponent()
        End Sub
        Protected Overrides ReadOnly Property SuperTypes As IEnumerable(Of PanelSuperType)
            Get
                Return {PanelSuperType.Area}
            End Get
        End Property
    End Class
    Partial Public Class BotonGraficosBarras
        Inherits BotonesPanelType
        Public Sub New()
            InitializeComponent()
        End Sub
        Protected Overrides ReadOnly Property SuperTypes As IEnumerable(Of PanelSuperType)
            Get
                Return {PanelSuperType.Barra}
            End Get
        End Property
    End Class
    Partial Public Class BotonGraficosCircular
        Inherits BotonesPanelType
        Public Sub New()
            InitializeComponent()
        End Sub
        Protected Overrides ReadOnly Property SuperTypes As IEnumerable(Of PanelSuperType)
            Get
                Return {PanelSuperType.PieChart}
            End Get
        End Property
    End Class
    Partial Public Class BotonGraficosDispersion
        Inherits BotonesPanelType
        Public Sub New()
            InitializeComponent()
        End Sub
        Protected Overrides ReadOnly Property SuperTypes As IEnumerable(Of PanelSuperType)
            Get
                Return {PanelSuperType.ScatterPlot}
            End Get
        End Property
    End Class
    Partial Public Class BotonGraficosLineas
        Inherits BotonesPanelType
        Public Sub New()
            InitializeComponent()
        End Sub
        Protected Overrides ReadOnly Property SuperTypes As IEnumerable(Of PanelSuperType)
            Get
                Return {PanelSuperType.Linea}
            End Get
        End Property
    End Class
    Partial Public Class BotonTablas
        Inherits BotonesPanelType
        Public Sub New()
            InitializeComponent()
        End Sub
        Protected Overrides ReadOnly Property SuperTypes As IEnumerable(Of PanelSuperType)
            Get
                Return {PanelSuperType.Tabla}
            End Get
        End Property
    End Class

    Partial Public Class BotonVisualizacionAvanzada
        Inherits BotonesPanelType
        Public Sub New()
            InitializeComponent()
        End Sub

    End Class
End Namespace
