Namespace Paneles

    Partial Public Class VentanaBase

        ''' <summary>
        ''' The style of a panel shown in its own window (taken by the XAML through x:Static): a margin around it.
        ''' </summary>
        Public Shared ReadOnly Property PanelBase As Style = CreatePanelBaseStyle()

        Private Shared Function CreatePanelBaseStyle() As Style
            Dim s As New Style(GetType(Global.DorsaVel.Paneles.PanelBase))
            s.Setters.Add(New Setter(FrameworkElement.MarginProperty, New Thickness(5)))
            s.Seal()
            Return s
        End Function

    End Class

End Namespace
