' Shows a fixed-height dialog for a GoogleAuthKeys object's client id and secret, set up through
' EstablecerViewModel. Show returns the Boolean result of MostrarVentana. Because the constructor
' is private, Show is the only way to open the panel.
Imports System.Windows
Imports ValmeZo
Imports ValmeZo.Language
Imports DorsaVel
Imports DorsaVel.Paneles
Imports DorsaVel.Paneles.PanelBase

Namespace View

    Partial Public Class PanelGoogleAuthKeys

        Inherits PanelBase

        <ModelProperty> Public Property ClientId As String
        <ModelProperty> Public Property ClientSecret As String

        Private Sub New(props As GoogleAuthKeys)
            MyBase.New(Literals.GoogleAuthenticationKeys)
            InitializeComponent()
            Me.StartSize = New Size(500, MyBase.MinHeight)
            Me.IsHeightSizable = False
            Me.EstablecerViewModel(props, False)
        End Sub

        Public Shared Function Show(props As GoogleAuthKeys) As Boolean
            Return VentanaBase.MostrarVentana(New PanelGoogleAuthKeys(props))
        End Function

    End Class

End Namespace
