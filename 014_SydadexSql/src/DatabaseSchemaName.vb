''' <summary>
''' Represents a schema name that may carry a database prefix: any dot means a database is present,
''' and the second-to-last segment is taken as the database name.
''' </summary>
Friend Class DatabaseSchemaName
    Inherits Identifier

    Sub New(nombreCompleto As String)
        MyBase.New(IdentifierType.Schema, nombreCompleto)
    End Sub

    Public Overrides Function TieneDatabase() As Boolean
        Return FullName.Split("."c).Count <> 1
    End Function

    Public Overrides Function DatabaseName() As String
        Return If(TieneDatabase(), FullName.Split("."c).Reverse.ElementAt(1), FullName)
    End Function

    Friend Overrides Function Code(config As Config) As SqlString
        ' When SQL output is requested and a prefix exists, only the last segment is emitted;
        ' otherwise the base class renders the name.
        Return If(config.IsSql And TieneDatabase(), CType(FullName.Split("."c).Last, SqlString), MyBase.Code(config))
    End Function
End Class
