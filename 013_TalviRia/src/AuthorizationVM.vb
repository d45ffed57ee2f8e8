Imports ValmeZo, Sydadex.Sql, ValmeZo.ExtensionesDeLocation, ValmeZo.ExtensionesDeUsuarios

''' <summary>
''' Representa una autorización con información relativa a las consultas SQL 
''' definidas en el servidor.
''' </summary>
<SerializationPriority(SerializationPriorities.Authorization)> _
Friend Class AuthorizationVM : Implements IAuthorization

    ''' <summary>
    ''' Tiene la información relativa a la configuración de conexión al servidor con la BD que 
    ''' se está configurando por las autorizaciones.
    ''' </summary>
    Private ReadOnly BindingConfiguration As BindingConfiguration

    ''' <summary>
    ''' Es el grupo raíz de la configuración de conexión al servidor. Contiene todos los usuarios 
    ''' del servidor. Su valor dependerá del modo de autenticación definido.
    ''' </summary>
    Private ReadOnly Property RootGroup() As IUserGroup
        Get
            ' A missing binding configuration is treated like Active Directory mode, so users are checked
            ' against the directory service.
            If BindingConfiguration Is Nothing OrElse
                BindingConfiguration.AuthenticationMode = CronoAuthenticationMode.ActiveDirectory Then
                Return ActiveDirectory.CurrentUserRootGroup
            Else
                Return BindingConfiguration.Properties.Users
            End If
        End Get
    End Property

    ''' <summary>
    ''' Crea una nueva instancia de la clase <see cref="AuthorizationVM"/>.
    ''' </summary>
    Public Sub New(ByVal auth As IAuthorization, ByVal binding As BindingConfiguration, ByVal dir As IDirectoryLocation)
        Me.Authorization = auth
        Me.BindingConfiguration = binding
        ' Both binding and dir must be set, since binding.Location is read here even though
        ' RootGroup allows a missing binding.
        RutaRelativa = dir.RelativePathFrom(binding.Location)
        ' A relative result gets a leading backslash so it reads as rooted at the chosen folder,
        ' e.g. "Sub\a.xml" becomes "\Sub\a.xml".
        If Not IO.Path.IsPathRooted(RutaRelativa) Then RutaRelativa = "\" & RutaRelativa
    End Sub

    ''' <summary>
    ''' Tiene la autorización actual.
    ''' </summary>
    Public Property Authorization() As IAuthorization
        Get
            Return _Authorization
        End Get
        Set(ByVal value As IAuthorization)
            _Authorization = value
        End Set
    End Property
    ''' <summary>
    ''' Tiene el valor de la autorización actual.
    ''' </summary>
    Private _Authorization As IAuthorization

    ''' <summary>
    ''' Tiene un texto que describe la ruta relativa del archivo del que se obtiene la 
    ''' autorización.
    ''' </summary>
    Public Property RutaRelativa() As String
        Get
            Return _RutaRelativa
        End Get
        Set(ByVal value As String)
            _RutaRelativa = value
        End Set
    End Property
    Private _RutaRelativa As String

    ''' <summary>
    ''' Tiene el tipo de acceso determinado por la autorización.
    ''' </summary>
    Public Property Access() As AccessType _
    Implements IAuthorization.Access
        Get
            ' Reads and writes pass through to the wrapped authorization, so Authorization must be
            ' set first.
            Return Authorization.Access
        End Get
        Set(ByVal value As AccessType)
            Authorization.Access = value
        End Set
    End Property

    ''' <summary>
    ''' Tiene el nombre del usuario al que hace referencia la autorización.
    ''' </summary>
    Public Property UserName() As String _
    Implements IAuthorization.UserName
        Get
            ' Like Access, a change here changes the wrapped authorization itself.
            Return Authorization.UserName
        End Get
        Set(ByVal value As String)
            Authorization.UserName = value
        End Set
    End Property

    ''' <summary>
    ''' Obtiene un valor que indica si la autorización está vigente.
    ''' </summary>
    Public ReadOnly Property IsValid() As Boolean
        Get
            ' Checked on every read against the current root group, so the result follows changes
            ' of authentication mode.
            Return RootGroup.Contains(UserName)
        End Get
    End Property

    ''' <summary>
    ''' Tiene el nombre descriptivo del usuario al cual hace referencia la autorización.
    ''' </summary>
    Public ReadOnly Property DisplayName() As String _
    Implements IAuthorization.DisplayName
        Get
            Return UserName
        End Get
    End Property

End Class
