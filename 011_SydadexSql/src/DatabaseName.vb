''' <summary>
''' Names the database a query reads from, either by name or by a file literal. With a file literal,
''' the file's text is deserialized into the catalog at construction and the name stays Nothing, so
''' the database counts as the default one. GetCatalog resolves lazily and caches any non-null
''' result: the default database takes the transpile context's first catalog, a named one is looked
''' up by name, and a Nothing result is retried on the next call. Code renders "FROM DATABASE"
''' followed by the file literal, the name through Encorcheta, or nothing, and always ends with a
''' newline.
''' </summary>
Class DatabaseName
    Inherits SimpleName
    Implements IClausulaFrom
    Public Property FileLiteral As FileLiteralValue
    Private _MyCatalog As ICatalog
    Public Sub New(name As String)
        MyBase.New(name)
    End Sub
    Public ReadOnly Property IsDefaultDatabase As Boolean
        Get
            Return Name.IsNullOrEmpty()
        End Get
    End Property
    Public Sub New(fileliteral As FileLiteralValue)
        MyBase.New(Nothing)
        Me.FileLiteral = fileliteral
        _MyCatalog = Me.FileLiteral.ReadAllText.SydadexDeserialize(Of ICatalog)()
    End Sub
    Private Function IClausulaFrom_Code(config As Config) As SqlString Implements IClausulaFrom.Code
        Return Code(config)
    End Function

    Public Function GetCatalog() As ICatalog
        If _MyCatalog IsNot Nothing Then

            Return _MyCatalog
        Else
            If IsDefaultDatabase Then
                _MyCatalog = TranspileContext?.Catalogs?.FirstOrDefault
            ElseIf Name IsNot Nothing Then
                _MyCatalog = (TranspileContext?.Catalogs).EmptyIfNull.GetCatalogByName(Name)
            End If
            Return _MyCatalog
        End If
    End Function
    Friend Overrides Function Code(config As Config) As SqlString
        If FileLiteral IsNot Nothing Then
            Return $"FROM DATABASE {FileLiteral.ToString}" & vbNewLine
        Else
            If Name.IsNullOrEmpty Then
                Return "FROM DATABASE" & vbNewLine
            Else
                Return $"FROM DATABASE {Name.Encorcheta}" & vbNewLine
            End If
        End If
    End Function
End Class
