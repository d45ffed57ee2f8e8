' Asks the user where to save, in a fixed-size window at its minimum size with neither accept nor
' cancel buttons. SetModeAndCloseCommand records the chosen SaveMode and accepts the panel, so the
' caller reads SaveMode afterward.
Imports System.Windows
Imports ValmeZo
Imports ValmeZo.Language
Imports DorsaVel
Imports DorsaVel.Paneles

Namespace BellaLin.View
Public Class PanelFormaGuardar
    Inherits PanelBase

    Public Property SaveMode As SaveMode

    Public Sub New()
        MyBase.New(Literals.WhereToSave)
        InitializeComponent()
        DataContext = New Clon(Me)
        StartSize = New Size(MinWidth, MinHeight)
        IsHeightSizable = False
        IsWidthSizable = False
        MostrarBtnAceptar = False
        MostrarBtnCancelar = False
    End Sub

    Public Property SetModeAndCloseCommand As New Comando(AddressOf SetModeAndClose)

    ''' <summary>
    ''' The mode must be set before Aceptar, so the caller sees it once the window closes.
    ''' </summary>
    Private Sub SetModeAndClose(mode As SaveMode)
        SaveMode = mode
        Aceptar()
    End Sub
End Class
End Namespace
