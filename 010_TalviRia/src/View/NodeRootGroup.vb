Imports ValmeZo
Imports DorsaVel

Namespace View

    ''' <summary>
    ''' A group of users of a site: its children are its users and subgroups.
    ''' </summary>
    Public Class NodeUserGroup
        Inherits Nodo

        Public Sub New(group As IUserGroup)
            Me.Group = group
            Texto = group.Name
            Icono = Recursos.BitmapImage("/Resources/img/16x16/users_family.png")
            AutoLeerHijos = True
            ObtenedorHijos = Function() group.Users
            ConstructorNodos = Function(u) If(TypeOf u Is IUserGroup, New NodeUserGroup(DirectCast(u, IUserGroup)), New NodeUser(DirectCast(u, IUserBase)))
        End Sub

        Public ReadOnly Property Group As IUserGroup

    End Class

    ''' <summary>
    ''' The root group of the users of a site (the tree's root node).
    ''' </summary>
    Public Class NodeRootGroup
        Inherits NodeUserGroup

        Public Sub New(rootGroup As IUserGroup)
            MyBase.New(rootGroup)
            AutoExpandir = True
        End Sub

        Public ReadOnly Property RootGroup As IUserGroup
            Get
                Return Group
            End Get
        End Property

    End Class

    ''' <summary>
    ''' A user of a site.
    ''' </summary>
    Public Class NodeUser
        Inherits Nodo

        Public Sub New(user As IUserBase)
            Me.User = user
            Texto = user.Name
            Icono = Recursos.BitmapImage("/Resources/img/16x16/user1.png")
            MostrarComoPadre = False
            ' A site user (IUser) is edited on double click.
            If TypeOf user Is IUser Then ComandoDobleClick = New Comando(Sub() If PanelUser.Show(DirectCast(user, IUser)) Then Texto = user.Name)
        End Sub

        Public ReadOnly Property User As IUserBase

    End Class

End Namespace
