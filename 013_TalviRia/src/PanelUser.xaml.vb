' Fixed-size dialog for editing a user's Name and FullName, both marked as model properties. The
' private constructor leaves Show as the only way to open it. It returns MostrarVentana's result.
' Accepting with an empty name is refused.
Imports System.Windows
Imports ValmeZo
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Paneles

Namespace View
Public Class PanelUser
Inherits PanelBase

    Private Sub New(ByVal user As IUser)
        MyBase.New(ValmeZo.Language.Literals.ManageAuthorizations)
        Me.InitializeComponent()
        ' The start size equals the minimum size, and resizing is turned off below, so the window
        ' stays that size.
        Me.StartSize = New Size(MinWidth, MinHeight)
        Me.IsHeightSizable = False
        Me.IsWidthSizable = False

        Me.EstablecerViewModel(user)

        Me.AcceptIconVisible = True
    End Sub

    Public Overrides Function GuardarCambios() As Boolean
        ' A null or empty Name shows a message and returns False, so the base save never runs.
        If Name.IsNullOrEmpty() Then
            UserInteraction.Box(ValmeZo.Language.Literals.TheUserNameMustBeEntered)
            Return False
        End If

        Return MyBase.GuardarCambios()
    End Function

    Public Shared Function Show(ByVal user As IUser) As Boolean
        Dim p As New PanelUser(user)

        Return VentanaBase.MostrarVentana(p)
    End Function

    <ModelProperty>
    Public Property Name As String

    <ModelProperty>
    Public Property FullName As String

End Class
End Namespace
