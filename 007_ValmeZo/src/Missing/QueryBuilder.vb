Imports Sydadex.Sql

''' <summary>
''' Builds a RenreVo SELECT over a catalog's business items: its columns (an expression under an
''' alias), its predicates, an optional TOP filter and the order of its columns.
''' </summary>
Public Class QueryBuilder

    Public Sub New()
    End Sub

    Public Sub New(catalog As ICommonCatalog)
        Me.Catalog = catalog
    End Sub

    Public ReadOnly Property Catalog As ICommonCatalog
    Public Property TopFilter As TopFilter

    Private ReadOnly Columns As New List(Of String)
    Private ReadOnly Predicates As New List(Of String)
    Private ReadOnly OrderColumns As New List(Of String)

    Public Sub AddColumn(name As String, expression As IExpression)
        AddColumn(name, expression.RenreVo, True)
    End Sub

    ''' <summary>
    ''' Adds a column from its RenreVo text; without an alias the column keeps its own name.
    ''' </summary>
    Public Sub AddColumn(name As String, renreVo As String, withAlias As Boolean)
        Columns.Add(If(withAlias, $"{renreVo} {name.EncorchetaSiToca}", renreVo))
    End Sub

    Public Sub AddPredicate(renreVo As String)
        If Not String.IsNullOrWhiteSpace(renreVo) Then Predicates.Add(renreVo)
    End Sub

    Public Sub AddPredicates(expressions As IEnumerable(Of IExpression))
        For Each expression In expressions.EmptyIfNull
            AddPredicate(expression.RenreVo)
        Next
    End Sub

    Public Sub AddOrderBy(name As String, descending As Boolean)
        OrderColumns.Add(name.EncorchetaSiToca & If(descending, " DESC", ""))
    End Sub

    Public ReadOnly Property RenreVo As String
        Get
            Dim sb As New Text.StringBuilder("SELECT ")
            Dim top = TopFilter?.RenreVo
            If Not String.IsNullOrEmpty(top) Then sb.Append(top).Append(" ")
            sb.Append(String.Join(", ", Columns))
            ' Over a catalog the business items come from it (FROM DATABASE, found by name in the engine's catalogs).
            If Catalog IsNot Nothing Then sb.Append(" FROM DATABASE ").Append(Catalog.Name.Encorcheta)
            If Predicates.Count > 0 Then sb.Append(" WHERE ").Append(String.Join(" AND ", Predicates.Select(Function(p) $"({p})")))
            If OrderColumns.Count > 0 Then sb.Append(" ORDER BY ").Append(String.Join(", ", OrderColumns))
            Return sb.ToString
        End Get
    End Property

End Class
