' Dialog panel for editing one site binding: its name, location, catalogs location, host,
' authentication mode, anonymous access, enabled flag and users. Setting Location loads the users
' stored there and keeps a serialized snapshot, which SaveUsers compares against to write only
' real changes. Changing AuthenticationMode or Users rebuilds AuthorizationsManager. Switching to
' the Authorizations view writes pending mode and user changes to the location. GuardarCambios
' validates the input, takes the users from the tree's root group, and writes them to the location
' after the base save succeeds.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Markup
Imports ValmeZo
Imports DorsaVel
Imports DorsaVel.Paneles

Namespace View
    Partial Public Class PanelBindingConfiguration
        Inherits PanelBase

        Private _SelectedView As PanelBindingConfigurationViews = PanelBindingConfigurationViews.General
        Public Property SelectedView As PanelBindingConfigurationViews
            Get
                Return _SelectedView
            End Get
            Set(value As PanelBindingConfigurationViews)
                ' Changes are written only after loading, when the user moves to the
                ' Authorizations view. That way the authorizations shown work against what is
                ' stored at the location.
                If IsLoaded AndAlso value = PanelBindingConfigurationViews.Authorizations Then
                    SaveAutenticationMode()
                    SaveUsers()
                End If
                _SelectedView = value
            End Set
        End Property

        <ModelProperty()>
        Public Property Name As String

        Private SavedUsers As String
        Private _Location As IDirectoryLocation
        <ModelProperty()>
        Public Property Location As IDirectoryLocation
            Set(value As IDirectoryLocation)
                _Location = value
                If value Is Nothing Then
                    Users = Nothing
                    SavedUsers = Nothing
                Else
                    Dim props = value.BindingProperties
                    Me.Users = props.Users
                    Me.SavedUsers = Me.Users?.SydadexSerialize
                End If
            End Set
            Get
                Return _Location
            End Get
        End Property

        <ModelProperty()>
        Public Property CatalogsLocation As IDirectoryLocation

        <ModelProperty()>
        Public Property Host As String

        Private _AuthenticationMode As SydadexAuthenticationMode
        <ModelProperty()>
        Public Property AuthenticationMode As SydadexAuthenticationMode
            Set(value As SydadexAuthenticationMode)
                _AuthenticationMode = value
                RefreshUserAuthoriaztionsManager()
            End Set
            Get
                Return _AuthenticationMode
            End Get
        End Property

        <ModelProperty()>
        Public Property AllowAnonymousAccess As Boolean

        <ModelProperty()>
        Public Property IsEnabled As Boolean

        Private _Users As IUserGroup
        Public Property Users As IUserGroup
            Set(value As IUserGroup)
                _Users = value
                RefreshUserAuthoriaztionsManager()
            End Set
            Get
                Return _Users
            End Get
        End Property
        ''' <summary>
        ''' Each read copies the current Location, CatalogsLocation and AuthenticationMode into the
        ''' same private instance, so callers always see the latest panel values.
        ''' </summary>
        Public ReadOnly Property CurrentBinding As BindingConfiguration
            Get
                _CurrentBinding.Location = Location
                _CurrentBinding.CatalogsLocation = CatalogsLocation
                _CurrentBinding.AuthenticationMode = AuthenticationMode
                Return _CurrentBinding
            End Get
        End Property
        Public ReadOnly Property Binding As BindingConfiguration

        Public Property AuthorizationsManager As IUserAuthorizationsManager

        Private _CurrentBinding As New BindingConfiguration

        Private Sub New(siteBinding As BindingConfiguration, isNewSite As Boolean)
            MyBase.New(ValmeZo.Language.Literals.SiteProperties)
            ' Llamada necesaria para el diseñador.
            InitializeComponent()
            _Binding = siteBinding
            StartSize = New Size(500, 550)
            EstablecerViewModel(siteBinding)

            ' If Host is still empty once the view model is set up, it defaults to the wildcard
            ' "*", and bindings are notified of the change.
            If Host.IsNullOrEmpty Then
                Host = "*"
                Me.NotifySomePropertiesMightHaveChanged()
            End If
        End Sub

        ''' <summary>
        ''' Active Directory mode uses its own manager. Every other mode wraps the current Users, so
        ''' this must run again whenever either value changes.
        ''' </summary>
        Private Sub RefreshUserAuthoriaztionsManager()
            If AuthenticationMode = SydadexAuthenticationMode.ActiveDirectory Then
                AuthorizationsManager = New Wpf.ActiveDirectoryUserAuthorizationsManager
            Else
                AuthorizationsManager = New SpecificUsersAuthorizationsManager(Users)
            End If
        End Sub

        Private Sub SaveAutenticationMode()
            ' The header property is written to the location's config file only when the mode
            ' differs from the binding's mode. The binding is updated at the same moment, so
            ' repeated calls do not write again.
            If AuthenticationMode <> Binding.AuthenticationMode Then
                Binding.AuthenticationMode = AuthenticationMode
                Location.ConfigFile.WriteHeaderProperty(NameOf(AuthenticationMode), AuthenticationMode)
            End If
        End Sub

        Private Sub SaveUsers()
            Dim serializedUsers As String = Users?.SydadexSerialize
            ' Compares serialized forms with the snapshot, so an unchanged group is not rewritten.
            ' After a write the snapshot is moved forward.
            If Not SavedUsers.EsEquivalente(serializedUsers) Then
                Location.WriteHeaderProperty(NameOf(Users), Users)
                SavedUsers = serializedUsers
            End If
        End Sub

        Public Overrides Function GuardarCambios() As Boolean
            If Name.IsNullOrEmpty Then
                UserInteraction.Box(ValmeZo.Language.Literals.TheNameMustBeSpecified)
                Return False
            End If
            If Location Is Nothing Then
                UserInteraction.Box(ValmeZo.Language.Literals.TheLocationToWhichTheLinkPointsMustBeSpecified)
                Return False
            End If
            ' A host such as "my site" or "a:b" is rejected, because spaces, colons and slashes
            ' are not allowed.
            If Host.ToString.ContainsAny(" ", ":", "/") Then
                UserInteraction.Box(ValmeZo.Language.Literals.TheHostHasNoAValidFormatTheSpacesAndCharactersColonBarAreNotAllowed)
                Return False
            End If
            ' The users saved are whatever the tree's root node holds. If that node is not a
            ' NodeRootGroup, Users becomes Nothing.
            Users = TryCast(treeViewUsers.NodoPadre, NodeRootGroup)?.RootGroup
            If MyBase.GuardarCambios() Then
                ' Runs only after the base save succeeds; the users are then written to the
                ' location as server properties.
                Dim props As New BellaLinServerProperties With {
                .Users = Users}
                props.SaveTo(Location)
                Return True
            Else
                Return False
            End If
        End Function

        Public Shared Function Show(binding As BindingConfiguration, isNewSite As Boolean) As Boolean
            Dim viewModel As New PanelBindingConfiguration(binding, isNewSite)
            Return VentanaBase.MostrarVentana(viewModel)
        End Function
    End Class
End Namespace
