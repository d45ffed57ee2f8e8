' Builds two tabs: a users grid, and a groups list with the selected user's memberships below it.
' Each tab has a button bar, and every button action goes through Run, which shows any exception
' in a box so a failing call leaves the window open. Reload runs first on Loaded and again after
' each create or delete. It refetches both lists and then refreshes the memberships list, which
' also follows every change of the grid's selection. Membership buttons refresh only that
' memberships list.
Namespace Paneles

    ''' <summary>
    ''' The users and groups kept in a database (UserManagement: its Users, UserGroups and Memberships tables): add,
    ''' change and delete users, add and delete groups, and put the selected user in or out of the selected group.
    ''' Each change is written to the database at once.
    ''' </summary>
    Public Class PanelDatabaseSydadexUsersManagement
        Inherits PanelBase

        Private ReadOnly Management As UserManagement
        ''' <summary>
        ''' With single selection, SelectedUser is always one row. Adding and deleting rows in the
        ''' grid is disabled, so those changes go only through the buttons.
        ''' </summary>
        Private ReadOnly UsersGrid As New DataGrid With {.AutoGenerateColumns = True, .CanUserAddRows = False, .CanUserDeleteRows = False, .SelectionMode = DataGridSelectionMode.Single}
        Private ReadOnly GroupsList As New ListBox With {.DisplayMemberPath = NameOf(DwhGroup.Name)}
        ''' <summary>
        ''' Has no display path: it shows the raw group ids of the selected user's memberships.
        ''' </summary>
        Private ReadOnly UserGroupsList As New ListBox

        Private Sub New(ds As IDataSource)
            MyBase.New(Literals.ManageUsers)
            Management = New UserManagement(ds)
            Dim usuarios As New DockPanel
            Dim botonesUsuarios = Barra({(Literals.NewUser, Sub() NewUser()), (Literals.Save, Sub() SaveUser()), (Literals.Delete, Sub() DeleteUser())})
            DockPanel.SetDock(botonesUsuarios, Dock.Top)
            usuarios.Children.Add(botonesUsuarios)
            usuarios.Children.Add(UsersGrid)
            Dim grupos As New DockPanel
            Dim botonesGrupos = Barra({(Literals.NewGroup, Sub() NewGroup()), (Literals.Delete, Sub() DeleteGroup()), ("+", Sub() AddMembership()), ("-", Sub() DeleteMembership())})
            DockPanel.SetDock(botonesGrupos, Dock.Top)
            ' The docked bar and memberships box are added before GroupsList, so the list, as the
            ' DockPanel's last child, fills the remaining space.
            Dim delUsuario As New GroupBox With {.Header = Literals.Users, .Content = UserGroupsList, .Height = 150}
            DockPanel.SetDock(delUsuario, Dock.Bottom)
            grupos.Children.Add(botonesGrupos)
            grupos.Children.Add(delUsuario)
            grupos.Children.Add(GroupsList)
            Dim tabs As New TabControl
            tabs.Items.Add(New TabItem With {.Header = Literals.Users, .Content = usuarios})
            tabs.Items.Add(New TabItem With {.Header = "Grupos", .Content = grupos})
            Items.Add(tabs)
            StartSize = New Size(800, 550)
            MostrarBtnCancelar = False
            AcceptIconVisible = False
            BtnAceptarSoloCierra = True
            ' Picking another user in the grid reloads the memberships list for that user.
            AddHandler UsersGrid.SelectionChanged, Sub() ShowUserGroups()
            AddHandler Loaded, Sub() Reload()
        End Sub

        Private Shared Function Barra(botones As IEnumerable(Of (Texto As String, Accion As Action))) As StackPanel
            Dim p As New StackPanel With {.Orientation = Orientation.Horizontal, .Margin = New Thickness(0, 0, 0, 4)}
            For Each b In botones
                Dim boton As New Button With {.Content = b.Texto, .Margin = New Thickness(2), .Padding = New Thickness(6, 1, 6, 1)}
                ' The action is kept in a local, so each button's handler holds the action of its
                ' own tuple.
                Dim accion = b.Accion
                AddHandler boton.Click, Sub() Run(accion)
                p.Children.Add(boton)
            Next
            Return p
        End Function

        ''' <summary>
        ''' Any exception from an action ends in a message box instead of escaping the click
        ''' handler.
        ''' </summary>
        Private Shared Sub Run(accion As Action)
            Try
                accion()
            Catch ex As Exception
                UserInteraction.Box(ex)
            End Try
        End Sub

        Private ReadOnly Property SelectedUser As DwhUser
            Get
                Return TryCast(UsersGrid.SelectedItem, DwhUser)
            End Get
        End Property

        Private ReadOnly Property SelectedGroup As DwhGroup
            Get
                Return TryCast(GroupsList.SelectedItem, DwhGroup)
            End Get
        End Property

        Private Sub Reload()
            ' If the management is not configured, a message naming the connection is shown, and
            ' the lists keep whatever they held before.
            If Not Management.IsCorrectlyConfigured Then
                UserInteraction.Box(Literals.ManageUsers & ": " & Management.Connection?.ToString)
                Return
            End If
            ' ToList takes a snapshot, so the grid does not see later database changes until the
            ' next Reload.
            UsersGrid.ItemsSource = Management.AllUsers().ToList
            GroupsList.ItemsSource = Management.AllGroups.ToList
            ShowUserGroups()
        End Sub

        Private Sub ShowUserGroups()
            Dim u = SelectedUser
            ' With no selected user, or when GetUserMemberships gives Nothing, the list is
            ' cleared.
            UserGroupsList.ItemsSource = If(u Is Nothing, Nothing, Management.GetUserMemberships(u)?.Select(Function(m) m.GroupId).ToList)
        End Sub

        Private Sub NewUser()
            ' A blank or whitespace-only answer creates nothing.
            Dim id = PanelCampoTexto.AskText(Literals.NewUser, Literals.NewUser, String.Empty)
            If String.IsNullOrWhiteSpace(id) Then Return
            ' The entered text serves as both the name and the full name, and the new user starts
            ' active.
            Management.CreateUser(New DwhUser With {.Name = id, .FullName = id, .Active = True})
            Reload()
        End Sub

        Private Sub SaveUser()
            ' CommitEdit pushes the pending row edit into the DwhUser before it is written.
            ' Without it, the last edited cell would not reach UpdateUser. No reload follows.
            UsersGrid.CommitEdit(DataGridEditingUnit.Row, True)
            If SelectedUser IsNot Nothing Then Management.UpdateUser(SelectedUser)
        End Sub

        Private Sub DeleteUser()
            If SelectedUser Is Nothing Then Return
            ' Reload runs after the delete so that the removed user leaves the grid and the
            ' selection resets.
            Management.DeleteUser(SelectedUser)
            Reload()
        End Sub

        Private Sub NewGroup()
            Dim id = PanelCampoTexto.AskText(Literals.NewGroup, Literals.NewGroup, String.Empty)
            If String.IsNullOrWhiteSpace(id) Then Return
            Management.CreateGroup(New DwhGroup With {.Name = id})
            Reload()
        End Sub

        Private Sub DeleteGroup()
            If SelectedGroup Is Nothing Then Return
            Management.DeleteGroup(SelectedGroup)
            Reload()
        End Sub

        Private Sub AddMembership()
            ' Both a user and a group must be selected. Otherwise nothing happens.
            If SelectedUser Is Nothing OrElse SelectedGroup Is Nothing Then Return
            Management.AddMembership(SelectedGroup, SelectedUser)
            ' Only the memberships list is refreshed, since the users and groups themselves are
            ' unchanged.
            ShowUserGroups()
        End Sub

        Private Sub DeleteMembership()
            If SelectedUser Is Nothing OrElse SelectedGroup Is Nothing Then Return
            Management.DeleteMembership(SelectedGroup, SelectedUser)
            ShowUserGroups()
        End Sub

        Public Shared Shadows Sub ShowDialog(ds As IDataSource)
            VentanaBase.MostrarVentana(New PanelDatabaseSydadexUsersManagement(ds))
        End Sub

    End Class

End Namespace
