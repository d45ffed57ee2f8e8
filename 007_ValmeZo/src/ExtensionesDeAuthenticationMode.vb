' Extension methods that resolve the current user from an authentication mode and tell whether an
' access type permits reading.
Imports Sydadex.Sql

Public Module ExtensionesDeAuthenticationMode
    <Runtime.CompilerServices.Extension()>
    Public Function User(authMode As SydadexAuthenticationMode) As AuthenticatedUser
        ' Any mode other than Windows, or Sydadex mode with no current web token, gives Nothing.
        Return If(authMode = SydadexAuthenticationMode.Windows, Device.CurrentWindowsUser,
            If(authMode = SydadexAuthenticationMode.Sydadex And WebToken.Current IsNot Nothing, New AuthenticatedUser With {.Username = WebToken.Current.SydadexUserName, .Mode = SydadexAuthenticationMode.Sydadex}, Nothing))
    End Function
    <Runtime.CompilerServices.Extension()>
    Public Function HasReadAccess(accesType As AccessType) As Boolean
        ' True only for Calculated and Read; every other access type is denied.
        Return accesType = AccessType.Calculated Or accesType = AccessType.Read
    End Function
End Module
