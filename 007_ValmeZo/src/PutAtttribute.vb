' Attribute whose constructor fixes the base HTTP method to PUT.
Imports System.Net.Http
Public Class PutAtttribute
    Inherits HttpMethodAtttribute
    Public Sub New()
        MyBase.New(HttpMethod.Put)

    End Sub
End Class
