' Attribute whose constructor fixes the base HTTP method to GET.
Imports System.Net.Http
Public Class GetAtttribute
    Inherits HttpMethodAtttribute
    Public Sub New()
        MyBase.New(HttpMethod.Get)
    End Sub
End Class
