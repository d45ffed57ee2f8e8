' Lets a user be picked for an authorization and edits a site's list of authorizations. Each of
' the two IUserAuthorizationsManager implementations answers SelectUserName: one opens a
' PanelActiveDirectory window, the other a selection list of the names found by walking a group
' tree. The Authorizations control works on the selection in its list box, asks PanelAutorizacion
' with the current AuthorizationsManager where needed, and then assigns a whole new list to
' Authorizations, whose change callback refills the list box.
Namespace Paneles

    ''' <summary>
    ''' Chooses a user (or group) of the Active Directory; <see cref="Name"/> is the account chosen.
    ''' </summary>
    Public Class PanelActiveDirectory
        Inherits PanelBase

        Private ReadOnly Control As Controls.ControlActiveDirectory

        Public Sub New(currentUser As String)
            MyBase.New(Literals.UserSelection)
            ' Seeding UserAccount with the current user makes the window open on the account
            ' already chosen.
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
                ' Shadows, not Overrides: a caller holding the panel as PanelBase reads the base
                ' Name, so SelectUserName keeps it typed as PanelActiveDirectory.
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
        ' When MostrarVentana returns False, currentUser is kept, so with currentUser "x" that
        ' case returns "x" and not the control's value.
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

    ''' <summary>
    ''' Yields the names below group, depth first, with a subgroup's own name before its members: a
    ''' root holding x and subgroup B of y and x gives x, B, y, x. The root's own name is not
    ''' yielded, and a Nothing group or Users list yields nothing.
    ''' </summary>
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
        ' Distinct keeps the first of each repeated name, so the example from Nombres lists x, B,
        ' y, and group names can be chosen too; SelectedItem starts the list on currentUser.
        Return PanelSeleccionObjeto.SelectSingleResultOrDefaultSelected(New PanelSeleccionObjetoOptions(Of String)(Nombres(AvailableUsers).Distinct.ToList) With {
            .Title = Literals.UserSelection, .SelectedItem = currentUser, .ImagePath = "/Resources/img/16x16/user1.png"})
    End Function

End Class

Namespace Controls

    ''' <summary>
    ''' The users and groups a site knows (the tree of its Nodes), beside its authorizations.
    ''' </summary>
    Public Class UserGroupSelector
        Inherits TreeViewExtendido

        Public Sub New()
            MinWidth = 180
        End Sub

    End Class

    ''' <summary>
    ''' The authorizations of a site or folder: the access of the users not listed (DefaultAccess) and the
    ''' list of the users' authorizations, added, edited (<see cref="Paneles.PanelAutorizacion"/>) and deleted
    ''' here; the users are chosen through AuthorizationsManager.
    ''' </summary>
    Public Class Authorizations
        Inherits DockPanel

        ''' <summary>
        ''' Defaults to AccessType.Undefined; the combo built in the constructor reads and writes it
        ''' through a two-way binding on this control.
        ''' </summary>
        Public Shared ReadOnly DefaultAccessProperty As DependencyProperty = DependencyProperty.Register(NameOf(DefaultAccess), GetType(AccessType), GetType(Authorizations), New FrameworkPropertyMetadata(AccessType.Undefined, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault))
        ''' <summary>
        ''' Each new value is copied into a list for Lista, and Nothing empties the list box. The
        ''' buttons always assign a new list, so this runs after every change and the DisplayName
        ''' values are read again.
        ''' </summary>
        Public Shared ReadOnly AuthorizationsProperty As DependencyProperty = DependencyProperty.Register(NameOf(Authorizations), GetType(IEnumerable(Of IAuthorization)), GetType(Authorizations), New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, Sub(d, e) DirectCast(d, Authorizations).Lista.ItemsSource = CType(e.NewValue, IEnumerable(Of IAuthorization))?.ToList))
        Public Shared ReadOnly AuthorizationsManagerProperty As DependencyProperty = DependencyProperty.Register(NameOf(AuthorizationsManager), GetType(IUserAuthorizationsManager), GetType(Authorizations))

        Private ReadOnly Lista As New ListBox With {.DisplayMemberPath = NameOf(IAuthorization.DisplayName), .MinHeight = 60}

        Public Sub New()
            Dim acceso As New ComboBox With {.ItemsSource = [Enum].GetValues(GetType(AccessType)), .Margin = New Thickness(0, 0, 0, 4)}
            acceso.SetBinding(ComboBox.SelectedItemProperty, New Data.Binding(NameOf(DefaultAccess)) With {.Source = Me, .Mode = Data.BindingMode.TwoWay})
            SetDock(acceso, Dock.Top)
            Children.Add(acceso)
            Dim botones As New StackPanel With {.Orientation = Orientation.Horizontal}
            Dim btnNuevo As New Button With {.Content = Literals._New, .Margin = New Thickness(2)}
            AddHandler btnNuevo.Click, Sub() Nueva()
            Dim btnEditar As New Button With {.Content = Literals.Edit, .Margin = New Thickness(2)}
            AddHandler btnEditar.Click, Sub() Editar()
            Dim btnBorrar As New Button With {.Content = Literals.Delete, .Margin = New Thickness(2)}
            AddHandler btnBorrar.Click, Sub() Borrar()
            botones.Children.Add(btnNuevo)
            botones.Children.Add(btnEditar)
            botones.Children.Add(btnBorrar)
            SetDock(botones, Dock.Top)
            Children.Add(botones)
            AddHandler Lista.MouseDoubleClick, Sub() Editar()
            ' Added last so the DockPanel lets the list fill the space left under the combo and
            ' the buttons.
            Children.Add(Lista)
        End Sub

        Public Property DefaultAccess As AccessType
            Get
                Return GetValue(DefaultAccessProperty)
            End Get
            Set(value As AccessType)
                SetValue(DefaultAccessProperty, value)
            End Set
        End Property

        Public Property Authorizations As IEnumerable(Of IAuthorization)
            Get
                Return GetValue(AuthorizationsProperty)
            End Get
            Set(value As IEnumerable(Of IAuthorization))
                SetValue(AuthorizationsProperty, value)
            End Set
        End Property

        Public Property AuthorizationsManager As IUserAuthorizationsManager
            Get
                Return GetValue(AuthorizationsManagerProperty)
            End Get
            Set(value As IUserAuthorizationsManager)
                SetValue(AuthorizationsManagerProperty, value)
            End Set
        End Property

        Private Sub Nueva()
            Dim auth As New Authorization
            ' Only an accepted panel appends the new authorization; EmptyIfNull lets the first one
            ' be added while Authorizations is Nothing.
            If Paneles.PanelAutorizacion.Show(auth, AuthorizationsManager) Then Authorizations = Authorizations.EmptyIfNull.Concat({auth}).ToList
        End Sub

        Private Sub Editar()
            Dim auth = TryCast(Lista.SelectedItem, IAuthorization)
            ' With nothing selected, or the panel not accepted, nothing happens; otherwise the
            ' same items go into a new list so the property changes and the list box is refilled.
            If auth IsNot Nothing AndAlso Paneles.PanelAutorizacion.Show(auth, AuthorizationsManager) Then Authorizations = Authorizations.ToList
        End Sub

        Private Sub Borrar()
            Dim auth = TryCast(Lista.SelectedItem, IAuthorization)
            ' Removal is by reference, so only this very object goes, even if another
            ' authorization looks the same; nothing asks for confirmation.
            If auth IsNot Nothing Then Authorizations = Authorizations.Where(Function(a) a IsNot auth).ToList
        End Sub

    End Class

End Namespace
