Imports ValmeZo

Namespace Reports
    Partial Public Class BotonTablas
        Inherits BotonesPanelType
        ''' <summary>
        ''' Checked only for Table. It is read during the base constructor, so avoid
        ''' instance state.
        ''' </summary>
        Protected Overrides ReadOnly Property SuperTypes As IEnumerable(Of Common.PanelSuperType)
            Get
                Return {PanelSuperType.Table}
            End Get
        End Property
        Public Sub New()
            MyBase.New()
            Call InitializeComponent()
        End Sub
    End Class

End Namespace
