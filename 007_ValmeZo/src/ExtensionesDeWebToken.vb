' Builds a NorterenClient directly from a WebToken.
Imports System.Runtime.CompilerServices

Public Module ExtensionesDeWebToken

    <Extension()>
    Public Function CreateNorterenClient(token As WebToken) As NorterenClient
        Return New NorterenClient(token)
    End Function

End Module
