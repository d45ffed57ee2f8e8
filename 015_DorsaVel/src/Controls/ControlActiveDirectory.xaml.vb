' A user control for browsing Active Directory groups in one tree and the users of the chosen
' group in a second tree, reporting the choice through the SelectedGroup, UserAccount and
' UserFullName dependency properties. The constructor sets a wait cursor and fills the group tree
' from the current user's root group. Choosing a group refills the user tree and sets UserAccount
' to the group name, while choosing a user sets the account and full name. On Loaded, a
' UserAccount set beforehand is used to select the matching group node and then its user node, and
' the wait cursor is cleared.
Imports System.Windows
Imports System.Windows.Input
Imports ValmeZo
Imports ValmeZo.Language
Imports DralaZa

Namespace Controls
Public Class ControlActiveDirectory

    Public Shared ReadOnly SelectedGroupProperty As DependencyProperty = DependencyProperty.Register("SelectedGroup", GetType(ActiveDirectoryGroup), GetType(ControlActiveDirectory))

    Public Shared ReadOnly UserAccountProperty As DependencyProperty = DependencyProperty.Register("UserAccount", GetType(String), GetType(ControlActiveDirectory))

    Public Shared ReadOnly UserFullNameProperty As DependencyProperty = DependencyProperty.Register("UserFullName", GetType(String), GetType(ControlActiveDirectory))

    Public ReadOnly Property RootGroup As ActiveDirectoryGroup
        Get
            Return ActiveDirectory.CurrentUserRootGroup
        End Get
    End Property

    Public Property SelectedGroup As ActiveDirectoryGroup
        Get
            Return GetValue(SelectedGroupProperty)
        End Get
        Set
            SetValue(SelectedGroupProperty, Value)
        End Set
    End Property

    Public Property UserAccount As String
        Get
            Return GetValue(UserAccountProperty)
        End Get
        Set
            SetValue(UserAccountProperty, Value)
        End Set
    End Property

    Public Property UserFullName As String
        Get
            Return GetValue(UserFullNameProperty)
        End Get
        Set
            SetValue(UserFullNameProperty, Value)
        End Set
    End Property

    Public Sub New()
        ' The wait cursor stays in force until uc_Loaded sets Mouse.OverrideCursor back to
        ' Nothing.
        Mouse.OverrideCursor = Cursors.Wait
        InitializeComponent()
        ' The whole group tree hangs from one root node that wraps the current user's root group.
        treeGrupos.NodoPadre = New NodoGrupoActiveDirectory(RootGroup)
    End Sub

    ''' <summary>
    ''' Group-tree selection handler: only a NodoGrupoActiveDirectory counts as a group selection,
    ''' and anything else, including no selection, clears all three properties.
    ''' </summary>
    Private Sub SelectedGroup_Changed(sender As Object, e As RoutedPropertyChangedEventArgs(Of Object))
        If TypeOf e.NewValue Is NodoGrupoActiveDirectory Then
            SelectedGroup = DirectCast(e.NewValue, NodoGrupoActiveDirectory).Group
            ' The user tree is replaced, not merged, so only users of the newly chosen group stay
            ' listed.
            treeUsuarios.Nodes = SelectedGroup.Users.Select(Function(u) New NodoUsuarioActiveDirectory(u)).ToList
            ' With a group but no user chosen, the account is the group's name and the full name
            ' is an empty string, unlike the Nothing values used when nothing is chosen.
            UserAccount = SelectedGroup.Name
            UserFullName = String.Empty
        Else
            SelectedGroup = Nothing
            UserAccount = Nothing
            UserFullName = Nothing
        End If
    End Sub

    ''' <summary>
    ''' User-tree selection handler; clearing the user selection resets account and full name but
    ''' leaves SelectedGroup as it was.
    ''' </summary>
    Private Sub SelectedUserChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Object))
        If TypeOf e.NewValue Is NodoUsuarioActiveDirectory Then
            Dim usr = DirectCast(e.NewValue, NodoUsuarioActiveDirectory).User
            UserAccount = usr.Name
            UserFullName = usr.FullName
        Else
            UserAccount = Nothing
            UserFullName = Nothing
        End If
    End Sub

    Private Sub uc_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If Not String.IsNullOrEmpty(UserAccount) Then
            ' Only the direct child groups of RootGroup are searched, and the name match is a
            ' case-sensitive String.Equals; if several users share the name, the first one found
            ' wins.
            Dim user = RootGroup.Groups.SelectMany(Function(g) g.Users).FirstOrDefault(Function(u) u.Name.Equals(UserAccount))
            If user IsNot Nothing Then
                ' When the same user object belongs to several groups, the first group in
                ' RootGroup.Groups order is chosen.
                Dim grupo = RootGroup.Groups.Where(Function(g) g.Users.Contains(user)).FirstOrDefault
                ' Only nodes that already exist in the visual tree can be found, so a group node
                ' that has not been generated yet is missed and nothing is preselected.
                Dim nodoGrupo = treeGrupos.VisualTreeDescendants(Of NodoGrupoActiveDirectory).Where(Function(n) n.Group Is grupo).FirstOrDefault
                If nodoGrupo IsNot Nothing Then
                    nodoGrupo.IsSelected = True
                    ' The user lookup only succeeds if treeUsuarios already holds this group's
                    ' user nodes when it runs; DirectCast throws if an item is not a
                    ' NodoUsuarioActiveDirectory.
                    Dim nodoUsuario = treeUsuarios.Items.Cast(Of Object).Select(Function(n) DirectCast(n, NodoUsuarioActiveDirectory)).Where(Function(n) n.User Is user).FirstOrDefault
                    If nodoUsuario IsNot Nothing Then
                        nodoUsuario.IsSelected = True
                    End If
                End If
            End If
        End If

        ' Runs on every path, so the cursor set in the constructor is always released once the
        ' control loads.
        Mouse.OverrideCursor = Nothing
    End Sub
End Class
End Namespace
