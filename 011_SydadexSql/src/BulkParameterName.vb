''' <summary>
''' Identifier fixed to the BulkParameter type; all parsing happens in Identifier.
''' </summary>
Class BulkParameterName
    Inherits Identifier


    Public Sub New(ByVal nombreCompleto As String)
        MyBase.New(IdentifierType.BulkParameter, nombreCompleto)
    End Sub

End Class
