' Attribute whose constructor fixes the base HTTP method to DELETE.
Imports System.Net.Http
Public Class DeleteAtttribute
    Inherits HttpMethodAtttribute
    Public Sub New()
        MyBase.New(HttpMethod.Delete)
    End Sub
End Class
