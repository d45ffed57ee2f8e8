Namespace Paneles

    ''' <summary>
    ''' Chooses a user (or group) of the Active Directory; <see cref="Name"/> is the account chosen.
    ''' </summary>
    Public Class PanelActiveDirectory
        Inherits PanelBase

        Private ReadOnly Control As Controls.ControlActiveDirectory

        Public Sub New(currentUser As String)
            MyBase.New(Literals.UserSelection)
            Control = New Controls.ControlActiveDirectory With {.UserAccount = currentUser}
            Content = Control
            StartSize = New Size(600, 450)
            AcceptIconVisible = False
        End Sub

        ''' <summary>
        ''' The account of the user or group chosen.
        ''' </summary>
        Public Shadows ReadOnly Property Name As String
            Get
                Return Control.UserAccount
            End Get
        End Property

    End Class

End Namespace

''' <summary>
''' The users of the authorizations are those of the Active Directory.
''' </summary>
Public Class ActiveDirectoryUserAuthorizationsManager
    Implements IUserAuthorizationsManager

    Public Property AvailableUsers As IUserGroup Implements IUserAuthorizationsManager.AvailableUsers

    Public Function SelectUserName(currentUser As String) As String Implements IUserAuthorizationsManager.SelectUserName
        Dim p As New Paneles.PanelActiveDirectory(currentUser)
        Return If(VentanaBase.MostrarVentana(p), p.Name, currentUser)
    End Function

End Class

''' <summary>
''' The users of the authorizations are the ones of a group (and its subgroups).
''' </summary>
Public Class SpecificUsersAuthorizationsManager
    Implements IUserAuthorizationsManager

    Public Sub New(users As IUserGroup)
        AvailableUsers = users
    End Sub

    Public Property AvailableUsers As IUserGroup Implements IUserAuthorizationsManager.AvailableUsers

    Private Shared Iterator Function Nombres(group As IUserGroup) As IEnumerable(Of String)
        If group Is Nothing Then Return
        For Each u In group.Users.EmptyIfNull
            If TypeOf u Is IUserGroup Then
                Yield u.Name
                For Each n In Nombres(DirectCast(u, IUserGroup))
                    Yield n
                Next
            Else
                Yield u.Name
            End If
        Next
    End Function

    Public Function SelectUserName(currentUser As String) As String Implements IUserAuthorizationsManager.SelectUserName
        Return PanelSeleccionObjeto.SelectSingleResultOrDefaultSelected(New PanelSeleccionObjetoOptions(Of String)(Nombres(AvailableUsers).Distinct.ToList) With {
            .Title = Literals.UserSelection, .SelectedItem = currentUser, .ImagePath = "/Resources/img/16x16/user1.png"})
    End Function

End Class
