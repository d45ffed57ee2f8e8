' Dialog for editing a Google authentication client ID and secret. Show builds the panel around
' the given keys and returns the window's result, which the caller uses to decide whether to keep
' the edited copy.
Imports System.Windows
Imports ValmeZo
Imports DorsaVel
Imports DorsaVel.Paneles

Namespace View
    Partial Public Class PanelGoogleAuthKeys
        Inherits PanelBase

        <ModelProperty>
        Public Property ClientId As String

        <ModelProperty>
        Public Property ClientSecret As String

        Private Sub New(props As GoogleAuthKeys)
            MyBase.New(ValmeZo.Language.Literals.GoogleAuthenticationKeys)
            ' Llamada necesaria para el diseñador.
            InitializeComponent()

            ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

            StartSize = New Size(500, MinHeight)
            ' Only the width can be resized; the height stays at the panel's minimum.
            IsHeightSizable = False
            EstablecerViewModel(props)
        End Sub

        Public Shared Function Show(props As GoogleAuthKeys) As Boolean
            Dim viewModel As New PanelGoogleAuthKeys(props)
            Return VentanaBase.MostrarVentana(viewModel)
        End Function
    End Class
End Namespace
