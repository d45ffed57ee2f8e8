''' <summary>
''' Constant URI literal. Code writes URI followed by the serialized URI text, Value and Evaluate
''' both return the Uri object itself, and ToString reuses the SQL form.
''' </summary>
Friend Class UriLiteralValue
    Inherits br

    Public Property Uri As Uri
    Public Sub New(uri As Uri)
        Me.Uri = uri
    End Sub

    Friend Overrides Function Subexpresiones() As IEnumerable(Of Expression)
        Return {}
    End Function

    Friend Overrides Function Code(config As Config) As SqlString
        Return String.Format("URI {0}", CronoSerialize(Uri.ToString))
    End Function

    Public Overrides Function Value() As Object
        Return Uri
    End Function

    Public Overrides Function ToString() As String
        Return SQL()
    End Function

    Friend Overrides Function Evaluate(config As Config) As Object
        Return Value()
    End Function

    Public Overrides Function EsConstante() As Boolean
        Return True
    End Function
End Class
