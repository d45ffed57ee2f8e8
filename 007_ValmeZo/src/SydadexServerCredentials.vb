' Network credentials whose plain user name and password live in a NetworkCredential. The
' interface properties return them encrypted and decrypt whatever is assigned, so callers of User
' and Password only handle the encrypted form.
Imports Sydadex.Sql
Imports System.Net

<SDL("NETWORK CREDENTIALS")>
Public Class SydadexServerCredentials
    Implements IDriveCredentials

    <NoSerialize>
    Public ReadOnly Property NetCredentials As NetworkCredential = New NetworkCredential

    Public Function HasValidNetworkCredentials() As Boolean
        ' Counts as valid when the user name has non-whitespace text; the password is not checked.
        Return Not NetCredentials.UserName.IsNullOrEmptyOrSpaces()
    End Function

    Public Property User As String Implements IDriveCredentials.User
        Get
            Return NetCredentials.UserName?.TryEncrypt()
        End Get
        Set
            NetCredentials.UserName = Value?.TryDecrypt()
        End Set
    End Property

    Public Property Password As String Implements IDriveCredentials.Password
        Get
            Return NetCredentials.Password?.TryEncrypt()
        End Get
        Set
            NetCredentials.Password = Value?.TryDecrypt()
        End Set
    End Property
End Class
