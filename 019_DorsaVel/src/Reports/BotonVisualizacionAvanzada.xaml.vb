' A ribbon split check button built from its XAML markup on top of BotonesPanelType.
Imports System.Windows

Namespace Reports
    Partial Public Class BotonVisualizacionAvanzada
        Inherits BotonesPanelType

        Public Sub New()
            MyBase.New()
            Call InitializeComponent()
        End Sub
    End Class
End Namespace
