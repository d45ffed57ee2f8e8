''' <summary>
''' Indica el tipo de autenticación utilizada en una conexión concreta.
''' </summary>
Public Enum SydadexAuthenticationMode
    ''' <summary>
    ''' CreateSpecific gives this mode its own exception type; any other mode gets the general
    ''' one.
    ''' </summary>
    Sydadex
    Http
End Enum
