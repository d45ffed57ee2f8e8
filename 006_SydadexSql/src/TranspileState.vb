''' <summary>
''' Accumulates the SQL variables and the deep predicates collected during transpilation, with
''' predicates indexed by the alias prefix of the identifiers they use. Both collections stay
''' Nothing until their first Add creates them.
''' </summary>
Friend Class TranspileState
    Public Property DeepPredicates As StringDictionary(Of List(Of IExpression))
    Public Property SqlVariables As List(Of ISqlVariable)

    Public Sub Add(variables As IEnumerable(Of ISqlVariable))
        For Each variable In variables
            Add(variable)
        Next
    End Sub

    Public Sub Add(variable As ISqlVariable)
        If SqlVariables Is Nothing Then SqlVariables = New List(Of ISqlVariable)
        SqlVariables.Add(variable)
    End Sub

    Public Sub Add(predicates As DeepPredicateList)
        If DeepPredicates Is Nothing Then DeepPredicates = New StringDictionary(Of List(Of IExpression))
        With DeepPredicates
            For Each predicate In predicates.PredicateItems
                ' Keeps only the first part of two-part identifiers, deduplicated. A predicate
                ' using t.a and t.b is filed once under "t", and a predicate with two aliases is
                ' filed under both.
                Dim columnAliases = predicate.DescendientesTipo(Of IdentifierValue).
                                                Where(Function(identifier) identifier.Parts.Count = 2).
                                                Select(Function(identifier) identifier.Parts.First).
                                                Distinct
                For Each columnAlias In columnAliases
                    If Not .ContainsKey(columnAlias) Then .Add(columnAlias, New List(Of IExpression))
                    .Item(columnAlias).Add(predicate)
                Next
            Next
        End With
    End Sub

End Class
