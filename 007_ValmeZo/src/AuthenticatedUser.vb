' Holds a user identity (mode, name, and groups and domain taken from an optional IUserGroup
' repository) and decides what that user may do with files, locations, catalogs and business
' items. Each check reads the target's list of authorizations and passes it to
' AutorizacionEfectiva. That method picks the last entry that Applies to this user through "*",
' "?", the user name or one of the groups. An empty or missing list grants read-only access, and a
' non-empty list with no matching entry denies. The IsAuthorized, HasRead and HasReadWrite checks
' then compare the resulting AccessType with the one required.
Imports System.IO
Imports System.Net
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

<SDL("AUTHENTICATED USER")>
Public Class AuthenticatedUser
    Public Const UserVariableName = "@USER"
    Public Const AuthKey = "Auth"

    Property Mode As SydadexAuthenticationMode
    Property Username As String
    Property Groups As IEnumerable(Of String)
    Property DomainName As String
    Property DomainPath As String

    ''' <summary>
    ''' Shared instance returned for every empty authorization list, granting read-only access to
    ''' all users.
    ''' </summary>
    Shared DefaultRead As New Sydadex.Sql.Authorization With {.Access = AccessType.ReadOnly, .UserName = AuthorizationAllMark}
    Public Shared DefaultDeny As New Sydadex.Sql.Authorization With {.Access = AccessType.Deny, .UserName = AuthorizationAllMark}
    ''' <summary>
    ''' Built by the parameterless constructor: mode None, user name "?" and no repository.
    ''' </summary>
    Public Shared DefaultAnonymous As New AuthenticatedUser

    Public Const AuthorizationAllMark = "*"
    Public Const AuthorizationAnonymousMark = "?"

    Public Sub New()
        Me.New(SydadexAuthenticationMode.None, AuthorizationAnonymousMark, Nothing)
    End Sub

    Public Sub New(mode As SydadexAuthenticationMode, name As String, repository As IUserGroup)
        Me.Mode = mode
        Me.Username = name
        Me.Groups = repository.TryGruposDe(name)
        Me.Repository = repository
        ' With no repository, as from the parameterless constructor, the domain name and path stay
        ' Nothing.
        Me.DomainName = repository?.Name
        Me.DomainPath = repository?.Path
    End Sub

    Function AutorizacionEfectiva(file As IO.FileSystemInfo) As IAuthorization
        Dim listaAutorizaciones = file.TryAuthorizations
        Return AutorizacionEfectiva(listaAutorizaciones)
    End Function

    Function AutorizacionEfectiva(location As ILocation) As IAuthorization
        Dim listaAutorizaciones = location.TryAuthorizations
        Return AutorizacionEfectiva(listaAutorizaciones)
    End Function

    Function IsAuthorized(cat As ICommonCatalog) As Boolean
        Return HasReadAccess(cat.Authorizations)
    End Function

    Function IsAuthorized(bi As ICommonBusinessItem) As Boolean
        Return HasReadAccess(bi.Authorizations)
    End Function

    Function HasReadAccess(auths As IEnumerable(Of IAuthorization)) As Boolean
        Return AutorizacionEfectiva(auths).Access.HasReadAccess
    End Function

    Function AutorizacionEfectiva(auths As IEnumerable(Of IAuthorization)) As IAuthorization
        ' Nothing or an empty list grants read-only access, not denial.
        If auths.IsNullOrEmpty Then Return DefaultRead

        ' Taking the last matching entry lets later entries override earlier ones. For user bob,
        ' the list ["*" Deny, "bob" ReadWrite] yields ReadWrite. The reversed order yields Deny,
        ' because "*" matches everyone.
        Dim a As IAuthorization = auths.EmptyIfNull.LastOrDefault(
            Function(p)
                Return Applies(p)
            End Function)
        ' Once a list has entries, a user matched by none of them is denied.
        If a Is Nothing Then Return DefaultDeny
        Return a
    End Function

    Private Function Applies(permiso As IAuthorization) As Boolean
        Dim permisoUsuario = permiso.UserName
        Select Case permisoUsuario
            Case AuthorizationAllMark
                Return True
            Case AuthorizationAnonymousMark
                ' A "?" entry applies to an anonymous user, and to every user unless it is a Deny.
                ' So a "?" Deny blocks only anonymous users.
                Return (Me.IsAnonymous) Or (permiso.Access <> AccessType.Deny)
            Case else
                ' The user name is tried first, then each group; a Nothing Groups value is treated
                ' as empty.
                If permisoUsuario.EsEquivalente(Username) Then
                    Return True
                ElseIf EmptyIfNull(Groups).Any(Function(groupName) permisoUsuario.EsEquivalente(groupName)) Then
                    Return True
                Else
                    Return False
                End If
        End Select
    End Function

    ''' <summary>
    ''' Access is granted if it equals the required level, or if read is required and ReadWrite is
    ''' granted. Requiring ReadWrite with ReadOnly granted returns False.
    ''' </summary>
    Function IsAuthorized(fi As FileSystemInfo, Optional accesRequired As AccessType = AccessType.ReadOnly) As Boolean
        Dim acceso = AccessTypeTo(fi)

        If accesRequired = acceso Then Return True
        If accesRequired = AccessType.ReadOnly And acceso = AccessType.ReadWrite Then Return True
        Return False
    End Function

    Function IsReadAuthorized(location As ILocation) As Boolean
        Return IsAuthorized(location, AccessType.ReadOnly)
    End Function

    Function IsWriteAuthorized(location As ILocation) As Boolean
        Return IsAuthorized(location, AccessType.ReadWrite)
    End Function

    Private Function IsAuthorized(location As ILocation, accesRequired As AccessType) As Boolean
        Dim acceso = AccessTypeTo(location)

        If accesRequired = acceso Then Return True
        ' Unlike the file overload, any access for which HasReadAccess holds satisfies a read
        ' request.
        If accesRequired = AccessType.ReadOnly And acceso.HasReadAccess Then Return True
        Return False
    End Function

    Function AccessTypeTo(fi As FileSystemInfo) As AccessType
        Dim auth = AutorizacionEfectiva(fi)
        If auth Is Nothing Then Return AccessType.Deny
        Return auth.Access
    End Function

    Function AccessTypeTo(location As ILocation) As AccessType
        Dim auth = AutorizacionEfectiva(location)
        If auth Is Nothing Then Return AccessType.Deny
        Return auth.Access
    End Function

    Function HasReadWriteAccessTo(location As ILocation) As Boolean
        Dim acceso = AccessTypeTo(location)
        ' Only exactly ReadWrite counts here.
        Return acceso = AccessType.ReadWrite
    End Function

    Function HasReadAccessTo(location As ILocation) As Boolean
        Dim acceso = AccessTypeTo(location)
        Return acceso.HasReadAccess
    End Function

    ''' <summary>
    ''' Set once in the constructor and Nothing for the parameterless constructor.
    ''' </summary>
    Public ReadOnly Repository As IUserGroup
End Class
