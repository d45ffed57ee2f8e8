' Edits a user's name and full name in a fixed-size panel. Show opens it through MostrarVentana
' and returns that result. Saving is refused with a message while Name is empty, and otherwise
' falls through to the base class save.
Imports System.Windows
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql

Namespace Paneles
Public Class PanelUser
    Inherits PanelBase

    <ModelProperty()> Public Property Name As String
    <ModelProperty()> Public Property FullName As String

    Private Sub New(user As IUser)
        MyBase.New(Literals.ManageAuthorizations)
        Me.InitializeComponent()
        ' The start size equals the minimum size, and the two lines after it turn off resizing, so
        ' the window stays at this size.
        Me.StartSize = New Size(MinWidth, MinHeight)
        Me.IsHeightSizable = False
        Me.IsWidthSizable = False
        EstablecerViewModel(user, False)
        Me.AcceptIconVisible = True
    End Sub

    Public Overrides Function GuardarCambios() As Boolean
        If Name.IsNullOrEmpty Then
            UserInteraction.Box(Literals.TheUserNameMustBeEntered)
            Return False
        End If
        Return MyBase.GuardarCambios
    End Function

    Public Shared Function Show(user As IUser) As Boolean
        Return VentanaBase.MostrarVentana(New PanelUser(user))
    End Function

End Class
End Namespace
