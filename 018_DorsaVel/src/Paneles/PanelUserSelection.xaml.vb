' Lets the user pick a user or group from those under the given root group. Show returns the pick,
' or Nothing when the window does not report acceptance.
Imports ValmeZo
Imports ValmeZo.Language

Namespace Paneles
Public Class PanelUserSelection
    Inherits PanelBase

    Public Property Users As IUserGroup
    Public Property SelectedUser As IUserBase
    ''' <summary>
    ''' Stays False: nothing shown here assigns it.
    ''' </summary>
    Public ReadOnly Property AllowEditUsers As Boolean = False

    Public Sub New(availableUsersRootGroup As IUserGroup)
        MyBase.New(Literals.UserSelection)
        Me.InitializeComponent()
        Me.Users = availableUsersRootGroup
        Me.DataContext = New Clon(Me)
    End Sub

    Public Overrides Function GuardarCambios() As Boolean
        ' Acceptance is blocked with a message until something is selected.
        If Me.SelectedUser Is Nothing Then
            UserInteraction.Box(Literals.NoUserOrGroupHasBeenSelected)
            Return False
        End If
        Return True
    End Function

    Public Shared Function Show(availableUsersRootGroup As IUserGroup) As IUserBase
        Dim p As New PanelUserSelection(availableUsersRootGroup)
        If VentanaBase.MostrarVentana(p) Then
            Return p.SelectedUser
        Else
            Return Nothing
        End If
    End Function

End Class
End Namespace
