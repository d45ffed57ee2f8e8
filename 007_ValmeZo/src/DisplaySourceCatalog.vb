' Display source backed by a catalog query. It can be built from a data panel by copying the
' panel's query, catalog and appearance, and at execution it resolves the catalog by name if the
' query lacks one.
Imports Sydadex.Sql

<SDL("DISPLAY SOURCE CATALOG")>
<ObsoleteName("DISPLAY PANEL")>
Public Class DisplaySourceCatalog
    Inherits DisplaySourceBase

    Public Property CatalogName As String
    Public Property Query As Query

    Public Sub New()
    End Sub

    Public Sub New(type As PanelType)
        Appearance.PanelType = type
    End Sub

    Public Sub New(panel As DataPanel)
        Me.Guid = panel.Guid
        Me.Query = panel.Consulta.SydadexClone
        Me.Query.Catalog = panel.Catalogo
        Me.CatalogName = Me.Query.Catalog?.Name
        Me.Appearance = New DisplayAppearance(panel)
    End Sub

    Public Overrides Function ExecuteQuery(predicatesRenreVo As IEnumerable(Of String), engine As EngineContext) As DataTable
        If Me.Query Is Nothing Then Throw New NullReferenceException(Language.Literals.UnreportedQuery)
        Dim catalog = Me.Query.Catalog
        ' The catalog is looked up by CatalogName and stored on the query so later calls reuse it,
        ' and an unknown name raises SydadexException.
        If catalog Is Nothing Then
            catalog = CType(engine.GetCatalogByName(Me.CatalogName), ICommonCatalog)
            Me.Query.Catalog = catalog
            If catalog Is Nothing Then Throw New SydadexException(String.Format(Language.Literals.CatalogNotFoundParameterBetweenParentheses, Me.CatalogName))
        End If
        Dim predicatesSelected = predicatesRenreVo.Select(Function(sel) New PredicateSelectedRow(sel, catalog))
        ' Predicates are bound to the resolved catalog and rendered into query text, which is then
        ' parsed and run by the catalog.
        Dim queryStatement = Me.Query.RenreVoSinGuids(predicatesSelected).ToQueryStatement()
        Return catalog.ExecuteQuery(queryStatement, engine)
    End Function

End Class
