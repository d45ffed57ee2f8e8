Namespace Reports

    ''' <summary>
    ''' The query <see cref="PanelQueryProperties"/> edits, the catalog it is written against (the query's own when none
    ''' is given), where that catalog is stored and its Guid.
    ''' </summary>
    Public Class PanelQueryPropertiesOptions

        Public Sub New(query As Query)
            Me.New(query, query?.Catalog, Nothing)
        End Sub

        Public Sub New(query As Query, catalog As ICommonCatalog, catalogLocation As ILocation)
            Me.Query = query
            Me.Catalog = If(catalog, query?.Catalog)
            Me.CatalogLocation = catalogLocation
        End Sub

        Public ReadOnly Property Query As Query
        Public ReadOnly Property Catalog As ICommonCatalog
        Public ReadOnly Property CatalogLocation As ILocation
        Public Property CatalogGuid As String

    End Class

End Namespace
