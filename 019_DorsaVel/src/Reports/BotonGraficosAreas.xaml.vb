Imports ValmeZo

Namespace Reports
    Partial Public Class BotonGraficosAreas
        Inherits BotonesPanelType

        ''' <summary>
        ''' Checked only for Area. It is read during the base constructor, so avoid
        ''' instance state.
        ''' </summary>
        Protected Overrides ReadOnly Property SuperTypes As IEnumerable(Of Common.PanelSuperType)
            Get
                Return {PanelSuperType.Area}
            End Get
        End Property

        Public Sub New()
            MyBase.New()
            Call InitializeComponent()
        End Sub
    End Class
End Namespace
