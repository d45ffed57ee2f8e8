Imports ValmeZo
Imports System.Windows
Namespace Reports
    Partial Public Class BotonGraficosLineas
        Inherits BotonesPanelType

        ''' <summary>
        ''' Checked only for Line. It is read during the base constructor, so avoid
        ''' instance state in here.
        ''' </summary>
        Protected Overrides ReadOnly Property SuperTypes As IEnumerable(Of Common.PanelSuperType)
            Get
                Return {PanelSuperType.Line}
            End Get
        End Property
        Public Sub New()
            MyBase.New()
            Call InitializeComponent()
        End Sub
    End Class
End Namespace
