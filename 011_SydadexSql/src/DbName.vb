''' <summary>
''' Identifier fixed to the Database type, parsed by the Identifier constructor.
''' </summary>
Class DbName
    Inherits Identifier

    Public Sub New(ByVal nombre As String)
        MyBase.New(IdentifierType.Database, nombre)
    End Sub

End Class
