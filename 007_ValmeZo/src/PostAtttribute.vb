' Attribute whose constructor fixes the base HTTP method to POST.
Imports System.Net.Http
Public Class PostAtttribute
    Inherits HttpMethodAtttribute
    Public Sub New()
        MyBase.New(HttpMethod.Post)
    End Sub
End Class
