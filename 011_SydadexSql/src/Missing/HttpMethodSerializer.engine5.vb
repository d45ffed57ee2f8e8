''' <summary>
''' Writes an HTTP method (UriLocation.Method) as its name, 'GET', which reads back through HttpMethod(String).
''' Without it the method was written as NULL.
''' </summary>
Friend Class HttpMethodSerializer
    Inherits CustomSerializer(Of Net.Http.HttpMethod)

    Public Sub New(item As Net.Http.HttpMethod)
        MyBase.New(item)
    End Sub

    Public Overrides Function Serialize() As String
        Return CronoSerialize(Of String)(Item.Method)
    End Function

End Class
