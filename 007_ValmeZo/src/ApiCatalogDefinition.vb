Public Class ApiCatalogDefinition
    Implements IApiCatalogDefinition

    Public Property Location As String Implements IApiCatalogDefinition.Location

    Public Property Name As String Implements IApiCatalogDefinition.Name
        Get
            Return Me.Location?.NameWithoutExtension
        End Get
        Set(value As String)

        End Set
    End Property

End Class
