' Links the interface view of expressions used by ValmeZo to the parser's concrete expression and
' predicate classes. Each partial class implements IExpression.Catalog explicitly. Its setter
' stores the catalog and then raises CatalogoCambiado, so listeners can re-read the expression
' against the new catalog. The extension module turns any IExpression into the parser's own
' Expression through ToExpressionPropia and ExpressionInterior. It then type-tests the inner node
' against the predicate classes to report the node's shape and operands. Most of these queries
' answer Nothing, False, None or an empty list when the expression is not of the kind asked.
Imports System.Runtime.CompilerServices

''' <summary>The catalog an expression is read against (ValmeZo's expressions and queries implement it).</summary>
Partial Public Interface IExpression
    Property Catalog As ICatalog
    ''' <summary>
    ''' Raised on every assignment through the interface setter, even when the same catalog is
    ''' assigned again; assigning Catalog directly on the class raises nothing.
    ''' </summary>
    Event CatalogoCambiado As EventHandler
End Interface

Partial Friend MustInherit Class Expression

    Public Event CatalogoCambiado As EventHandler Implements IExpression.CatalogoCambiado

    ''' <summary>
    ''' The Private explicit implementation means only callers holding an IExpression go through
    ''' this setter and fire the event.
    ''' </summary>
    Private Property IExpression_Catalog As ICatalog Implements IExpression.Catalog
        Get
            Return Catalog
        End Get
        Set(value As ICatalog)
            ' The value is stored before the event is raised, so handlers that read Catalog
            ' already see the new catalog.
            Catalog = value
            RaiseEvent CatalogoCambiado(Me, EventArgs.Empty)
        End Set
    End Property

End Class

Partial Friend Class PrintStm

    Public Event CatalogoCambiado As EventHandler Implements IExpression.CatalogoCambiado

    Private Property IExpression_Catalog As ICatalog Implements IExpression.Catalog
        Get
            Return Catalog
        End Get
        Set(value As ICatalog)
            Catalog = value
            RaiseEvent CatalogoCambiado(Me, EventArgs.Empty)
        End Set
    End Property

End Class

Partial Public Class ExpressionDictionary

    Public Event CatalogoCambiado As EventHandler Implements IExpression.CatalogoCambiado

    Private Property IExpression_Catalog As ICatalog Implements IExpression.Catalog
        Get
            Return Catalog
        End Get
        Set(value As ICatalog)
            Catalog = value
            RaiseEvent CatalogoCambiado(Me, EventArgs.Empty)
        End Set
    End Property

End Class

Partial Class ExpressionOfValue(Of T)

    Public Event CatalogoCambiado As EventHandler Implements IExpression.CatalogoCambiado

    Private Property IExpression_Catalog As ICatalog Implements IExpression.Catalog
        Get
            Return Catalog
        End Get
        Set(value As ICatalog)
            Catalog = value
            RaiseEvent CatalogoCambiado(Me, EventArgs.Empty)
        End Set
    End Property

End Class

''' <summary>
''' What ValmeZo's filters read off a parsed predicate (a comparison, BETWEEN, IN, THAT...) and off
''' an expression that names a business item of its catalog.
''' </summary>
Public Module ExtensionesDeExpresionesPredicado

    ''' <summary>
    ''' Nothing when ToExpressionPropia gives Nothing; otherwise the node wrapped inside the
    ''' parser's expression, which is what the type tests below inspect.
    ''' </summary>
    Private Function Interior(expr As IExpression) As Expression
        Return expr.ToExpressionPropia?.ExpressionInterior
    End Function

    ''' <summary>
    ''' Nothing unless the inner node is a Predicate, which makes the predicate helpers answer
    ''' False, Nothing or None for anything else.
    ''' </summary>
    Private Function Pred(expr As IExpression) As Predicate
        Return TryCast(Interior(expr), Predicate)
    End Function

    <Extension> Public Function IsPredicate(expr As IExpression) As Boolean
        Return Pred(expr) IsNot Nothing
    End Function

    <Extension> Public Function LeftOperand(expr As IExpression) As IExpression
        Return Pred(expr)?.LeftExpression
    End Function

    <Extension> Public Function RightOperand(expr As IExpression) As IExpression
        Return Pred(expr)?.RightExpression
    End Function

    <Extension> Public Function PredicateOperator(expr As IExpression) As OperatorType
        Dim p = Pred(expr)
        ' OperatorType.None marks "not a predicate", so callers can switch on the operator without
        ' testing IsPredicate first.
        Return If(p Is Nothing, OperatorType.None, p.Operator)
    End Function

    <Extension> Public Function IsPredicateBetween(expr As IExpression) As Boolean
        Return TypeOf Pred(expr) Is BetweenPredicate
    End Function

    <Extension> Public Function RightOperandBetween1(expr As IExpression) As IExpression
        ' For a BETWEEN predicate, Low is the first bound and High the second; both helpers give
        ' Nothing for any other predicate.
        Return TryCast(Pred(expr), BetweenPredicate)?.Low
    End Function

    <Extension> Public Function RightOperandBetween2(expr As IExpression) As IExpression
        Return TryCast(Pred(expr), BetweenPredicate)?.High
    End Function

    <Extension> Public Function IsPredicateThat(expr As IExpression) As Boolean
        Return TypeOf Pred(expr) Is ThatPredicate
    End Function

    <Extension> Public Function PredicateThat(expr As IExpression) As IExpression
        Return TryCast(Pred(expr), ThatPredicate)?.Predicate
    End Function

    <Extension> Public Function IsPredicateIn(expr As IExpression) As Boolean
        Return TypeOf Pred(expr) Is InListPredicate
    End Function

    ''' <summary>The items of an IN (...) list.</summary>
    <Extension> Public Function ExpressionListItems(expr As IExpression) As IEnumerable(Of IExpression)
        Dim p = TryCast(Pred(expr), InListPredicate)
        ' A non-IN expression and an IN without a list both give an empty array; otherwise ToList
        ' returns a new list of the items, each cast to IExpression.
        If p?.List Is Nothing Then Return New IExpression() {}
        Return p.List.Items.Cast(Of IExpression).ToList
    End Function

    ''' <summary>A text comparison (CONTAINS, STARTS WITH, ENDS WITH, LIKE...) against a list of values.</summary>
    <Extension> Public Function IsStringComparisionListPredicate(expr As IExpression) As Boolean
        Dim p = Pred(expr)
        ' IN lists are rejected first. After that, the result is True only when the operator is
        ' one of the eight text operators and the right operand's inner node is a PredicateList.
        If p Is Nothing OrElse TypeOf p Is InListPredicate Then Return False
        Return p.Operator.IsIn(OperatorType.Contains, OperatorType.NotContains, OperatorType.StartsWith, OperatorType.NotStartsWith,
                               OperatorType.EndsWith, OperatorType.NotEndsWith, OperatorType.Like, OperatorType.NotLike) AndAlso
               TypeOf p.RightExpression?.ExpressionInterior Is PredicateList
    End Function

    <Extension> Public Function IsPredicateInSubquery(expr As IExpression) As Boolean
        Return TypeOf Pred(expr) Is InQueryPredicate
    End Function

    <Extension> Public Function InSubquery(expr As IExpression) As IExpression
        Dim p = TryCast(Pred(expr), InQueryPredicate)
        ' The subquery's union statement is wrapped by Expression.Create so callers receive an
        ' IExpression; the result is Nothing when the predicate has no statement.
        Return If(p?.UnionStatement Is Nothing, Nothing, Expression.Create(p.UnionStatement))
    End Function

    <Extension> Public Function IsPredicateIsInSubquery(expr As IExpression) As Boolean
        Return TypeOf Pred(expr) Is IsInQueryPredicate
    End Function

    <Extension> Public Function IsInSubquery(expr As IExpression) As IExpression
        Dim p = TryCast(Pred(expr), IsInQueryPredicate)
        Return If(p?.UnionStatement Is Nothing, Nothing, Expression.Create(p.UnionStatement))
    End Function

    ''' <summary>Predicates joined by AND or OR.</summary>
    <Extension> Public Function IsMultiPredicate(expr As IExpression) As Boolean
        Return TypeOf Interior(expr) Is PredicateList
    End Function

    <Extension> Public Function IsMultiPredicateOr(expr As IExpression) As Boolean
        Dim pl = TryCast(Interior(expr), PredicateList)
        ' True only for an OR list; an AND list or a single predicate gives False.
        Return pl IsNot Nothing AndAlso pl.UnionType = TiposUnionFiltros.OR
    End Function

    ''' <summary>The kind of the expression's filter clause (WHERE, CASE, FILTER); None without one.</summary>
    <Extension> Public Function ExpressionFilterType(expr As IExpression) As FilterType
        If Not expr.IsExpressionFiltered Then Return FilterType.None
        ' The cast takes for granted that any expression IsExpressionFiltered accepts is an
        ' ExpressionUnary carrying a FilterClause.
        Return DirectCast(expr, ExpressionUnary).FilterClause.TipoFiltro
    End Function

    <Extension> Public Function IsDateConstant(expr As IExpression) As Boolean
        ' IsConstant is checked first, so ConstantValue is read only for constants.
        Return expr.IsConstant AndAlso TypeOf expr.ConstantValue Is Date
    End Function

    ''' <summary>The RenreVo of the expression with the business items named by their GUIDs.</summary>
    <Extension> Public Function RenreVoWithGuids(expr As IExpression) As String
        ' The output is RenreVo, with business items written with their GUIDs added; only the SQL
        ' text of the generated code is returned.
        Dim config As New Config With {.OutputType = CodeType.RenreVo, .TratamientoDeGuids = TratamientoDeGuidsType.Add}
        Return expr.ToExpressionPropia.Code(config).SQL
    End Function

    <Extension> Public Function SqlVariables(expr As IExpression) As IEnumerable(Of String)
        Return If(expr.ToExpressionPropia?.SqlVariables, New String() {})
    End Function

    <Extension> Public Function IntraIndicadores(expr As IExpression) As IEnumerable(Of IExpression)
        ' An expression with no own form yields an empty list; otherwise the items are cast to
        ' IExpression and copied into a list.
        Return If(expr.ToExpressionPropia?.IntraIndicadores, New Expression() {}).Cast(Of IExpression).ToList
    End Function

    <Extension> Public Function DescendientesTipo(Of T)(expr As IExpression) As IEnumerable(Of T)
        Dim own = expr.ToExpressionPropia
        If own Is Nothing Then Return New T() {}
        Return own.DescendientesTipo(Of T)()
    End Function

    <Extension> Public Function IsResultAggregable(expr As IExpression) As Boolean
        ' GetValueOrDefault turns "no own expression" into False.
        Return (expr.ToExpressionPropia?.IsResultAggregable).GetValueOrDefault
    End Function

    ''' <summary>The business item of the expression's catalog that the expression names (by name or GUID), or Nothing.</summary>
    <Extension> Public Function BusinessItem(expr As IExpression) As IBusinessItem
        If expr Is Nothing OrElse Not expr.IsColumnName Then Return Nothing
        ' The lookup runs against the expression's own Catalog, accepting either a name or a GUID;
        ' expressions that are not a column name return Nothing before the catalog is touched.
        Return expr.Catalog.GetBusinessItemByNameOrGuid(expr.ColumnName)
    End Function

    ''' <summary>The tables of the columns the expression reads.</summary>
    <Extension> Public Function TablesUsed(expr As IExpression) As IEnumerable(Of ITable)
        Return If(expr.ToExpressionPropia?.Tablas, New ITable() {})
    End Function

    ''' <summary>The tables the business item's definition reads.</summary>
    <Extension> Public Function TablesUsed(bi As IBusinessItem) As IEnumerable(Of ITable)
        ' This calls the IExpression overload on the item's definition; an item with no definition
        ' uses no tables.
        Return If(bi?.Definition Is Nothing, New ITable() {}, bi.Definition.TablesUsed)
    End Function

    ''' <summary>The table columns the expression reads.</summary>
    <Extension> Public Function TableColumns(expr As IExpression) As IEnumerable(Of ITableColumn)
        Return If(expr.ToExpressionPropia?.Campos, New ITableColumn() {})
    End Function

    <Extension> Public Function IsBusinessItem(expr As IExpression) As Boolean
        ' Each call repeats the catalog lookup that BusinessItem does.
        Return expr.BusinessItem IsNot Nothing
    End Function

End Module

''' <summary>An expression that can be shown to a user in words (ValmeZo's filters and expressions).</summary>
Public Interface ISqlReadable
    ''' <summary>
    ''' The localized parameter defaults to True, so callers get the localized wording unless they
    ''' pass False.
    ''' </summary>
    Function ToReadableString(Optional localized As Boolean = True) As String
    Function ToShortReadableString(Optional localized As Boolean = True) As String
End Interface
