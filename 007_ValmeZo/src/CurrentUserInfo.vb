' Captures the signed-in Windows user, the matching directory user object and the user's group
' names, all resolved once at construction from the current user's root group.
Imports Sydadex.Sql

Public Class CurrentUserInfo

    ''' <summary>
    ''' This initializer runs before the constructor body, so the lookups there can use it.
    ''' </summary>
    Public Property WindowsUserName As String = CurrentDomain.WindowsUserName

    Public Property ActiveDirectoryUser As ActiveDirectoryUser

    Public Property Groups As IEnumerable(Of String)

    Public Sub New()
        Dim raiz = ActiveDirectory.CurrentUserRootGroup
        Dim usuarios = raiz.AllUsers
        ActiveDirectoryUser = usuarios.Select(Function(u) New With {u, .adUser = u.TryCast(Of ActiveDirectoryUser)}).Where(Function(a) CBool(a.adUser?.Name = WindowsUserName)).Select(Function(a) CType(a.adUser, ActiveDirectoryUser)).FirstOrDefault()
        Groups = raiz.GruposDe(WindowsUserName).ToList()
    End Sub

End Class
