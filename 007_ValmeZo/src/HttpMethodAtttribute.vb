' Declares an empty AuthorizationAttribute and an abstract attribute base that stores the
' HttpMethod its subclasses pass in.
Imports System.Net.Http
Public Class AuthorizationAttribute
    Inherits Attribute

End Class
Public MustInherit Class HttpMethodAtttribute
    Inherits Attribute
    Private ReadOnly Method As HttpMethod
    Public Sub New(method As HttpMethod)
        Me.Method = method
    End Sub
End Class
