''' <summary>
''' Writes a Uri as the URI literal the grammar reads back (UriLiteralValue): URI 'address'. Without it an
''' address (UriLocation.Uri, what UriLocation.SerializeAs gives) was written as NULL.
''' </summary>
Friend Class UriSerializer
    Inherits CustomSerializer(Of Uri)

    Public Sub New(item As Uri)
        MyBase.New(item)
    End Sub

    Public Overrides Function Serialize() As String
        Return $"URI {CronoSerialize(Of String)(Item.ToString)}"
    End Function

End Class
