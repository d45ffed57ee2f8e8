' Edits a binding configuration in a dialog panel and saves it to the bound location. Choosing a
' Location loads that location's binding properties, which sets Users and SiteType and snapshots
' the serialized users. Changing Users or AuthenticationMode rebuilds the authorizations manager.
' Moving to the Authorizations view writes a changed authentication mode and user list to the
' location early. GuardarCambios validates the fields, then saves the properties object that
' matches SiteType along with the IsWebDirectory header.
Imports System.Windows
Imports ValmeZo
Imports ValmeZo.ExtensionesDeDirectoryLocation
Imports ValmeZo.Language
Imports Sydadex.Sql.ExtensionesDeObject_Sql
Imports Sydadex.Sql.ExtensionesDeString
Imports DorsaVel
Imports DorsaVel.ExtensionesDeFrameworkElement
Imports DorsaVel.ExtensionesDeWindow
Imports DorsaVel.Paneles
Imports DorsaVel.Paneles.PanelBase

Namespace View

    Public Enum PanelBindingConfigurationViews
        General
        Users
        Authorizations
        CatalogsAuthorizations
    End Enum

    Partial Public Class PanelBindingConfiguration

        Inherits PanelBase

        Private _SelectedView As PanelBindingConfigurationViews = PanelBindingConfigurationViews.General

        Public Property SelectedView As PanelBindingConfigurationViews
            Get
                Return _SelectedView
            End Get
            Set(value As PanelBindingConfigurationViews)
                ' Before the panel is loaded, only the view is recorded. Once loaded, switching to
                ' Authorizations first persists a changed authentication mode and user list to the
                ' location.
                If IsLoaded Then
                    If value = PanelBindingConfigurationViews.Authorizations Then
                        Me.SaveAutenticationMode()
                        Me.SaveUsers()
                    End If
                End If

                _SelectedView = value
            End Set
        End Property

        <ModelProperty> Public Property Name As String
        ''' <summary>
        ''' Serialized users as last loaded or written. SaveUsers compares against it to skip writes
        ''' when nothing changed.
        ''' </summary>
        Private SavedUsers As String

        Private _Location As IDirectoryLocation

        <ModelProperty> Public Property Location As IDirectoryLocation
            Get
                Return _Location
            End Get
            Set(value As IDirectoryLocation)
                _Location = value

                ' A null location clears both the users and their snapshot.
                If value Is Nothing Then
                    Me.Users = Nothing
                    Me.SavedUsers = Nothing
                Else
                    Dim props As IBindingProperties = BindingProperties(value)

                    ' Setting Users here also rebuilds the authorizations manager for the loaded
                    ' user group.
                    Me.Users = props.Users
                    Me.SiteType = props.Type
                    Me.SavedUsers = Me.Users?.SydadexSerialize
                End If
            End Set
        End Property

        <ModelProperty> Public Property CatalogsLocation As IDirectoryLocation
        <ModelProperty> Public Property Host As String

        Private _AuthenticationMode As SydadexAuthenticationMode

        <ModelProperty> Public Property AuthenticationMode As SydadexAuthenticationMode
            Get
                Return _AuthenticationMode
            End Get
            Set(value As SydadexAuthenticationMode)
                _AuthenticationMode = value
                Me.RefreshUserAuthoriaztionsManager()
            End Set
        End Property

        <ModelProperty> Public Property AllowAnonymousAccess As Boolean

        <ModelProperty> Public Property IsEnabled As Boolean

        Public Property SiteType As SiteTypes

        Private _Users As IUserGroup

        Public Property Users As IUserGroup
            Get
                Return _Users
            End Get
            Set(value As IUserGroup)
                _Users = value
                RefreshUserAuthoriaztionsManager()
            End Set
        End Property

        Public ReadOnly Property CurrentProperties As IBindingProperties
            Get
                ' Picks one of four preallocated property objects. Any SiteType other than
                ' LocalSite, WebSite or JsonApi falls to the BellaLinServerProperties object.
                If Me.SiteType = SiteTypes.LocalSite Then
                    Return Me.SiteProperties
                ElseIf Me.SiteType = SiteTypes.WebSite Then
                    Return Me.SydadexWebSiteProperties
                ElseIf SiteType = SiteTypes.JsonApi Then
                    Return Me.JsonApiSiteProperties
                Else
                    Return Me.BellaLinServerProperties
                End If
            End Get
        End Property

        Public ReadOnly Property SiteProperties As New SiteBindingProperties

        Public ReadOnly Property BellaLinServerProperties As New BellaLinServerProperties
        Public ReadOnly Property SydadexWebSiteProperties As New SydadexWebSiteProperties
        Public ReadOnly Property JsonApiSiteProperties As New JsonApiSiteProperties

        Private _CurrentBinding As New BindingConfiguration

        ''' <summary>
        ''' One shared instance is refreshed from the panel's current Location, CatalogsLocation and
        ''' AuthenticationMode on every read, so earlier holders of it see the new values too.
        ''' </summary>
        Public ReadOnly Property CurrentBinding As BindingConfiguration
            Get
                _CurrentBinding.Location = Me.Location
                _CurrentBinding.CatalogsLocation = Me.CatalogsLocation
                _CurrentBinding.AuthenticationMode = Me.AuthenticationMode
                Return _CurrentBinding
            End Get
        End Property

        Public ReadOnly Property Binding As BindingConfiguration

        Public Property AuthorizationsManager As IUserAuthorizationsManager

        Private Sub New(binding As BindingConfiguration, isNewSite As Boolean)
            MyBase.New(Literals.SiteProperties)
            Me.InitializeComponent()
            _Binding = binding
            Me.StartSize = New Size(500, 550)
            Me.EstablecerViewModel(binding, False)

            ' An empty host defaults to "*". Notifying afterwards makes the bound controls show
            ' it.
            If Me.Host.IsNullOrEmpty Then
                Me.Host = "*"
                Me.NotifySomePropertiesMightHaveChanged()
            End If
        End Sub

        ''' <summary>
        ''' Enabled only while Location is set.
        ''' </summary>
        Public ReadOnly Property EditPropertiesCommand As New Comando(AddressOf Me.EditProperties, Function() Me.Location IsNot Nothing)

        Private Sub EditProperties()
            PanelBindingProperties.Show(Me.CurrentProperties)
        End Sub

        Private Sub RefreshUserAuthoriaztionsManager()
            ' Active Directory mode needs no user list. Any other mode authorizes against the
            ' current Users, which may be Nothing.
            If AuthenticationMode = SydadexAuthenticationMode.ActiveDirectory Then
                Me.AuthorizationsManager = New ActiveDirectoryUserAuthorizationsManager()
            Else
                Me.AuthorizationsManager = New SpecificUsersAuthorizationsManager(Me.Users)
            End If
        End Sub

        Private Sub SaveAutenticationMode()

            ' Writes only when the mode differs from the binding's, updating both the binding in
            ' memory and the header of the location's config file. Location must be set for the
            ' write.
            If Me.AuthenticationMode <> Me.Binding.AuthenticationMode Then

                Me.Binding.AuthenticationMode = Me.AuthenticationMode
                Me.Location.ConfigFile.WriteHeaderProperty("AuthenticationMode", Me.AuthenticationMode)
            End If
        End Sub

        Private Sub SaveUsers()
            Dim str As String = Me.Users?.SydadexSerialize

            ' Serializing again and comparing with the snapshot avoids rewriting unchanged users.
            ' The snapshot is updated after writing, so repeated switches with no edits write only
            ' once.
            If Not Me.SavedUsers.EsEquivalente(str) Then
                Me.Location.WriteHeaderProperty("Users", Me.Users)
                Me.SavedUsers = str
            End If
        End Sub

        Public Overrides Function GuardarCambios() As Boolean
            ' Checks run in order and stop at the first failure with a message: name, then
            ' location, then host.
            If Name.IsNullOrEmpty Then
                UserInteraction.Box(Literals.TheNameMustBeSpecified)

                Return False
            End If

            If Me.Location Is Nothing Then
                UserInteraction.Box(Literals.TheLocationToWhichTheLinkPointsMustBeSpecified)

                Return False
            End If

            ' A host such as "example:80" or "a b" is rejected because it contains a colon or a
            ' space. The constructor's "*" default passes.
            If Host.ToString.ContainsAny({" ", ":", "/"}) Then
                UserInteraction.Box(Literals.TheHostHasNoAValidFormatTheSpacesAndCharactersColonBarAreNotAllowed)

                Return False
            End If

            ' Users come from the root node of the users tree. With no root node they become
            ' Nothing.
            Me.Users = Me.treeViewUsers.NodoPadre?.Cast(Of NodeRootGroup)?.RootGroup

            If MyBase.GuardarCambios() Then
                Dim actual As IBindingProperties = Me.CurrentProperties

                ' Properties are saved only after the base save succeeds, typed by SiteType.
                ' IsWebDirectory is written as true only for a local site.
                actual.Users = Me.Users

                If Me.SiteType = SiteTypes.LocalSite Then
                    Me.Location.SaveObject(Of SiteBindingProperties)(actual)
                ElseIf Me.SiteType = SiteTypes.WebSite Then
                    Me.Location.SaveObject(Of SydadexWebSiteProperties)(actual)
                ElseIf SiteType = SiteTypes.JsonApi Then
                    Me.Location.SaveObject(Of JsonApiSiteProperties)(actual)
                Else
                    Me.Location.SaveObject(Of BellaLinServerProperties)(actual)
                End If
                Me.Location.ConfigFile.WriteHeaderProperty("IsWebDirectory", Me.SiteType = SiteTypes.LocalSite)
                Return True
            End If

            Return False
        End Function

        Public Shared Function Show(binding As BindingConfiguration, isNewSite As Boolean) As Boolean
            ' Returns the result of MostrarVentana for a new panel over the given binding.
            Return VentanaBase.MostrarVentana(New PanelBindingConfiguration(binding, isNewSite))
        End Function

    End Class

End Namespace
