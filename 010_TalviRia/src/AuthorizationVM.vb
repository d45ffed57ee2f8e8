' Wraps an IAuthorization for display and validation. Access and UserName read and write straight
' through to the wrapped object, and DisplayName repeats the user name. IsValid checks that name
' against the user group that the binding selects. The constructor also records where the given
' directory sits relative to the binding's location, and stores that path rooted.
Imports ValmeZo
Imports Sydadex.Sql

<SerializationPriority(SerializationPriorities.Low)>
Friend Class AuthorizationVM
    Implements IAuthorization

    Private ReadOnly BindingConfiguration As BindingConfiguration
    Private _Authorization As IAuthorization
    Private _RutaRelativa As String

    ''' <summary>
    ''' Active Directory mode takes the current user's root group. Any other mode uses the users
    ''' stored in the binding's properties.
    ''' </summary>
    Private ReadOnly Property RootGroup As IUserGroup
        Get
            Dim binding As BindingConfiguration = BindingConfiguration

            If binding Is Nothing OrElse
                binding.AuthenticationMode = SydadexAuthenticationMode.ActiveDirectory Then

                Return ActiveDirectory.CurrentUserRootGroup
            Else
                Return binding.Properties.Users
            End If
        End Get
    End Property

    Public Sub New(auth As IAuthorization, binding As BindingConfiguration, dir As IDirectoryLocation)
        Me.Authorization = auth
        BindingConfiguration = binding
        ' A relative result such as "Docs\Sub" becomes "\Docs\Sub", so the stored path starts at
        ' the root.
        Me.RutaRelativa = dir.RelativePathFrom(binding.Location)

        If Not IO.Path.IsPathRooted(Me.RutaRelativa) Then
            Me.RutaRelativa = "\" + Me.RutaRelativa
        End If
    End Sub

    Public Property Authorization As IAuthorization
        Get
            Return _Authorization
        End Get
        Set(value As IAuthorization)
            _Authorization = value
        End Set
    End Property

    Public Property RutaRelativa As String
        Get
            Return _RutaRelativa
        End Get
        Set(value As String)
            _RutaRelativa = value
        End Set
    End Property

    Public Property Access As AccessType Implements IAuthorization.Access
        Get
            Return Me.Authorization.Access
        End Get
        Set(value As AccessType)
            Me.Authorization.Access = value
        End Set
    End Property

    Public Property UserName As String Implements IAuthorization.UserName
        Get
            Return Me.Authorization.UserName
        End Get
        Set(value As String)
            Me.Authorization.UserName = value
        End Set
    End Property

    Public ReadOnly Property IsValid As Boolean
        Get
            ' Needs UserName to be set on the wrapped authorization. Whether that name is a member
            ' is decided by the group that RootGroup returns.
            Return Me.RootGroup.Contains(Me.UserName)
        End Get
    End Property

    Public ReadOnly Property DisplayName As String Implements IAuthorization.DisplayName
        Get
            Return Me.UserName
        End Get
    End Property

End Class
