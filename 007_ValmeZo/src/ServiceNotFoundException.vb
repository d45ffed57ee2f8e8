' API exception for a missing service; the message names the request host, and the status is
' always NotFound.
Imports System.Net
Imports ValmeZo.Language

Public Class ServiceNotFoundException
    Inherits ApiException2

    Public Sub New(apiRequest As ApiRequest)
        MyBase.New($"{Literals.ServiceNotFoundOnThisHost}: {apiRequest.Host}", Nothing)
    End Sub

    Public Overrides Function StatusCode() As HttpStatusCode
        Return HttpStatusCode.NotFound
    End Function

End Class
