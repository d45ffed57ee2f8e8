' Panel for editing a folder's authorization list. The constructor loads the list from the
' folder's config file, wraps each entry in an AuthorizationVM, wires the commands and sets a Clon
' of the panel as DataContext. Add, edit, group-member listing, user checks and user selection
' pick Google or Active Directory tools from the binding's AuthenticationMode. A missing binding
' falls back to Active Directory. GuardarCambios writes the edited list back to the config file,
' or removes that file when the list is empty.
Imports System.Collections.ObjectModel
Imports ValmeZo
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Paneles
Imports DorsaVel.Controls

Namespace View
Public Class PanelAutorizacionesCarpeta
Inherits PanelBase

    Public ReadOnly Property AuthFile As IFileLocation
    Public ReadOnly Property DirectoryLocalizator As String
        Get
            ' AuthFile is the folder's config file, so its parent is the folder being edited.
            Return Me.AuthFile.ParentDirectory.Localizator
        End Get
    End Property

    Public Property CheckUserName As String
    Public Property Authorizations As ObservableCollection(Of IAuthorization)

    Private ReadOnly BindingConfiguration As BindingConfiguration

    Private Sub CheckIfModificado()
    End Sub

    ''' <summary>The rules of the folder (read from its config file's "Auth" header property).</summary>
    Public Sub New(directory As IDirectoryLocation, binding As BindingConfiguration)
        MyBase.New(directory.Localizator)
        AuthFile = directory.ConfigFile
        BindingConfiguration = binding
        ' EmptyIfNull turns a missing or unreadable header into an empty list instead of a
        ' failure.
        Authorizations = New ObservableCollection(Of IAuthorization)(
            directory.ConfigFile.TryReadHeaderProperty(Of IEnumerable(Of IAuthorization))(AuthenticatedUser.AuthKey).EmptyIfNull.
            Select(Function(a) CType(New AuthorizationVM(a, binding, directory), IAuthorization)))
        AddCommand = New Comando(Sub() AddAuthorization())
        ModifyCommand = New Comando(Sub(a) ModifyAuthorization(a))
        ShowAuthUsersCommand = New Comando(Sub(a) ShowAuthUsers(a))
        CheckUserPermissionCommand = New Comando(Sub(e) CheckUserPermission(e))
        SelectUserCommand = New Comando(Sub(u) SelectUser(u))
        Items.Add(New ControlGestionarAutorizaciones)
        ' The panel's own properties raise no change events, so SelectUser notifies through this
        ' Clon when CheckUserName changes.
        DataContext = New Clon(Me)
    End Sub

    Public Shared Function Show(directory As IDirectoryLocation, binding As BindingConfiguration) As Boolean
        Return VentanaBase.MostrarVentana(New PanelAutorizacionesCarpeta(directory, binding))
    End Function

    Public Property AddCommand As Comando
    Private Sub AddAuthorization()
        Dim auth As New Authorization

        ' The new authorization joins the list only when the edit dialog returns True, so a
        ' cancelled dialog adds nothing.
        If EditAuthorization(auth) Then
            Me.Authorizations.Add(New AuthorizationVM(auth, BindingConfiguration, Me.AuthFile.ParentDirectory))
        End If
    End Sub

    Public Property ModifyCommand As Comando
    Private Sub ModifyAuthorization(ByVal auth As IAuthorization)
        ' The authorization is edited in place, so the collection itself does not change.
        If EditAuthorization(auth) Then
            CheckIfModificado()
        End If
    End Sub

    Private Function EditAuthorization(ByVal auth As IAuthorization) As Boolean
        Dim result As Boolean

        ' A Nothing binding or any non-Google mode uses the Active Directory dialog.
        If Me.BindingConfiguration IsNot Nothing AndAlso Me.BindingConfiguration.AuthenticationMode = SydadexAuthenticationMode.Mixed_Google Then
            result = PanelAuthorizationGoogle.Show(auth, BindingConfiguration)
        Else
            result = VentanaBase.MostrarVentana(New PanelAutorizacionDesdeActiveDirectory(auth))
        End If

        Return result
    End Function

    Public Property ShowAuthUsersCommand As Comando
    Private Sub ShowAuthUsers(ByVal auth As IAuthorization)
        ControlGestionarAutorizaciones.ShowGroupUsers(RootGroup(), auth.UserName)
    End Sub

    Private Function RootGroup() As IUserGroup
        If Me.BindingConfiguration IsNot Nothing AndAlso Me.BindingConfiguration.AuthenticationMode = SydadexAuthenticationMode.Mixed_Google Then
            ' The null-conditional chain yields Nothing when the binding has no Properties.
            Return Me.BindingConfiguration?.Properties?.Users
        Else
            Return ActiveDirectory.CurrentUserRootGroup()
        End If
    End Function

    Public Property CheckUserPermissionCommand As Comando
    Private Sub CheckUserPermission(ByVal checkEvent As ControlGestionarAutorizaciones.CheckEventArgs)
        Dim adg As ActiveDirectoryGroup = Nothing

        If BindingConfiguration IsNot Nothing AndAlso BindingConfiguration.AuthenticationMode = SydadexAuthenticationMode.Mixed_Google Then
            ' The binding's Users must really be an ActiveDirectoryGroup, or DirectCast throws
            ' InvalidCastException.
            adg = DirectCast(BindingConfiguration.Properties.Users, ActiveDirectoryGroup)
        Else
            adg = ActiveDirectory.CurrentUserRootGroup
        End If

        ' The checked user is built in Active_Directory mode on both branches; only the root group
        ' differs.
        Dim checkUser As New AuthenticatedUser(SydadexAuthenticationMode.Active_Directory, checkEvent.CheckedName, adg)

        ' The unsaved list in this panel is checked first. Only when it gives no result does the
        ' check fall back to the parent of the folder. For a folder B inside A, B's pending list
        ' is checked, then A.
        checkEvent.Result = checkUser.AutorizacionEfectiva(Authorizations)
        If checkEvent.Result Is Nothing Then
            Dim parentFolder = Me.AuthFile.ParentDirectory.ParentDirectory
            checkEvent.Result = checkUser.AutorizacionEfectiva(parentFolder)
        End If

    End Sub

    Public Property SelectUserCommand As Comando
    Private Sub SelectUser(ByVal currentUser As String)
        If Me.BindingConfiguration IsNot Nothing AndAlso Me.BindingConfiguration.AuthenticationMode = SydadexAuthenticationMode.Mixed_Google Then
            Dim selected = PanelBindingConfigurationUserSelection.Show(Me.BindingConfiguration)
            ' CheckUserName changes only when a user was picked, not on cancel.
            If selected IsNot Nothing Then CheckUserName = selected.Name
        Else
            Dim panel As New PanelActiveDirectory(currentUser)
            If VentanaBase.MostrarVentana(panel) Then CheckUserName = panel.Name
        End If

        ' Runs even after a cancel, so the bound view always refreshes.
        DirectCast(Me.DataContext, Clon).NotifySomePropertiesMightHaveChanged()
    End Sub


    Public Overrides Function GuardarCambios() As Boolean
        ' With at least one entry the file is created if needed and the list written. An empty
        ' list deletes an existing file, so no empty header is left. The method returns True in
        ' every case.
        If Me.Authorizations.Count > 0 Then
            Me.AuthFile.CreateIfNotExists()
            Me.AuthFile.WriteHeaderProperty("Auth", Me.Authorizations)
        ElseIf Me.AuthFile.Exists Then
            Me.AuthFile.Delete()
        End If

        Return True
    End Function

End Class


End Namespace
