' Treats an HTTP status code as successful when its numeric value is between 200 and 299.
Imports System.Net
Imports System.Runtime.CompilerServices

Public Module ExtensionesDeHttpStatusCode

    <Extension>
    Public Function IsSuccessStatusCode(status As HttpStatusCode) As Boolean
        Return CType(status, Integer).IsBetween(200, 299)
    End Function

End Module
