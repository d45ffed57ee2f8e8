' Base for ribbon split check buttons that each stand for a set of panel super types and share one
' PanelType dependency property. When PanelType changes, the button is checked only if the new
' type's super type is in its set, and in that case it remembers that type and shows its image.
' Clicking the button's main part restores the remembered type, and CambiarPanelTypeCommand lets a
' dropdown set any type directly. SuperTypes is read from the constructor, so subclasses must
' answer it without instance state.
Imports ValmeZo
Imports DevExpress.Xpf.Bars
Imports System.Windows

Namespace Reports
    Public MustInherit Class BotonesPanelType : Inherits BarSplitCheckItem

#Region "Miembros"
        ''' <summary>
        ''' Holds the last PanelType whose super type belonged to this button; it stays Nothing
        ''' until one is selected.
        ''' </summary>
        Private _PreviousPanelType As PanelType?
        Private _CambiarPanelTypeCommand As Comando
#End Region

#Region "Colección PanelTypes"
        Protected MustOverride ReadOnly Property SuperTypes As IEnumerable(Of PanelSuperType)

#End Region

#Region "Propiedades"

#Region "PanelType"

        Public Shared ReadOnly PanelTypeProperty As DependencyProperty = DependencyProperty.Register(
            "PanelType", GetType(PanelType), GetType(BotonesPanelType),
            New FrameworkPropertyMetadata(AddressOf PanelType_Changed))

        Public Property PanelType() As PanelType
            Get
                Return GetValue(PanelTypeProperty)
            End Get
            Set(ByVal Value As PanelType)
                SetValue(PanelTypeProperty, Value)
            End Set
        End Property

        Public ReadOnly Property PreViousPanelType As PanelType
            Get
                If _PreviousPanelType Is Nothing Then
                    ' With nothing remembered yet, falls back to the first super type's default,
                    ' so a click still selects a type this button checks for.
                    Return SuperTypes.First().DefaultPanelType
                Else
                    Return _PreviousPanelType
                End If
            End Get
        End Property

        Private Shared Sub PanelType_Changed(obj As DependencyObject, e As DependencyPropertyChangedEventArgs)
            Dim vista As BotonesPanelType = obj
            vista.ComprobarChecked()
            If vista.Seleccionado Then
                ' Only matching types are remembered, so a later click returns to this button's
                ' own last type rather than another button's.
                vista._PreviousPanelType = vista.PanelType
                vista.LargeGlyph = vista.PanelType.Image
            End If
        End Sub

        Private Sub ComprobarChecked()
            IsChecked = Seleccionado
        End Sub

        Private ReadOnly Property Seleccionado As Boolean
            Get
                Return SuperTypes.Contains(PanelType.SuperType)
            End Get
        End Property

        Public Property CambiarPanelTypeCommand As Comando
            Get
                Return _CambiarPanelTypeCommand
            End Get
            Set(ByVal Value As Comando)
                _CambiarPanelTypeCommand = Value
            End Set
        End Property

        Private Sub CambiarPanelType(ct As PanelType)
            PanelType = ct
        End Sub

#End Region

#End Region

        Public Sub New()
            MyBase.New()
            ' The command's parameter is the PanelType to apply; setting PanelType runs
            ' PanelType_Changed.
            CambiarPanelTypeCommand = New Comando(Sub(ct As Common.PanelType) CambiarPanelType(ct))
            ' Runs during construction, which is why SuperTypes must not depend on subclass
            ' fields.
            ComprobarChecked()
            MyBase.Command = New Comando(Sub() SetPreviousPanelType())
        End Sub

        Private Sub SetPreviousPanelType()
            PanelType = PreViousPanelType
        End Sub
    End Class
End Namespace
