Imports Sydadex.Sql

Public Module ExtensionesDeAuthenticationMode
    <Runtime.CompilerServices.Extension()>
    Public Function User(authMode As CronoAuthenticationMode) As AuthenticatedUser
        ' Any mode other than Windows, or Crono mode with no current web token, gives Nothing.
        Return If(authMode = CronoAuthenticationMode.Windows, Device.CurrentWindowsUser,
            If(authMode = CronoAuthenticationMode.Crono And WebToken.Current IsNot Nothing, New AuthenticatedUser With {.Username = WebToken.Current.CronoUserName, .Mode = CronoAuthenticationMode.Crono}, Nothing))
    End Function
    <Runtime.CompilerServices.Extension()>
    Public Function HasReadAccess(accesType As AccessType) As Boolean
        ' Only Calculated and Read grant read access.
        Return accesType = AccessType.Calculated Or accesType = AccessType.Read
    End Function
End Module
