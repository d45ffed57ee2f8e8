Imports System.Runtime.CompilerServices

Public Module ExtensionesDeSydadexAuthentication

    ''' <summary>
    ''' True when the exception, or one it wraps, says the catalog asks for a Sydadex sign-in.
    ''' </summary>
    <Extension> Public Function IsSydadexAuthenticatedNeededException(ex As Exception) As Boolean
        Do While ex IsNot Nothing
            If TypeOf ex Is SydadexAuthenticationNeededException Then Return True
            ex = ex.InnerException
        Loop
        Return False
    End Function

    ''' <summary>
    ''' When the catalog could not be read for want of a sign-in (Sydadex authentication needed, or the
    ''' server answered Unauthorized), signs in with the Norteren desktop client; True when a new token
    ''' was obtained, so the caller can read the catalog again.
    ''' </summary>
    <Extension> Public Async Function SignInWithSydadexIfNeeded(ex As ReadingCatalogException) As Task(Of Boolean)
        If ex Is Nothing Then Return False
        If Not ex.IsSydadexAuthenticatedNeededException AndAlso
           (ex.InnerException Is Nothing OrElse ex.InnerException.HttpStatusCode <> Net.HttpStatusCode.Unauthorized) Then Return False
        Dim before = WebToken.Current
        Try
            Await WebToken.Authenticate(NorterenUserPool.DesktopApplicationClient)
        Catch authEx As Exception
            UserInteraction.Box(authEx)
            Return False
        End Try
        Return WebToken.Current IsNot Nothing AndAlso WebToken.Current IsNot before
    End Function

End Module
