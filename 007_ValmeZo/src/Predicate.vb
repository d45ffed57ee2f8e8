' Models one query condition: a left operand held in Value, an operator, and a list of right-hand
' expressions, optionally narrowed by a nested filter clause. It renders the condition as SQL
' through RenreVo and as display text through the readable-string methods. The shared
' CreatePredicate factories pick a class and constructor from the input's runtime type. The
' constructors set Value first, then Operator, then Expresiones. WhereClause is a nested
' multi-predicate whose update events are forwarded as expression changes, and ProcessNewValue
' moves an incoming expression's filter into it. SelectorPredicate keeps alternative predicates
' and delegates all rendering to the one chosen by SelectedIndex.
Imports Sydadex.Sql

Public Class Predicate
    Inherits PredicateBase
    Implements IQueryPredicate

#Region "Public Shared Functions"

    ''' <summary>
    ''' Sends an untyped object to the typed overload that matches its runtime type, checked in the
    ''' order shown. Any other type, such as a plain string, gives Nothing rather than an exception.
    ''' </summary>
    Public Shared Function CreatePredicate(o As Object) As PredicateBase
        If TypeOf o Is ICommonBusinessItem Then
            Return CreatePredicate(CType(o, ICommonBusinessItem))
        ElseIf TypeOf o Is ObjetoFiltrado Then
            Return CreatePredicate(CType(o, ObjetoFiltrado))
        ElseIf TypeOf o Is Sydadex.Sql.IExpression Then
            Return CreatePredicate(CType(o, Sydadex.Sql.IExpression))
        Else
            Return Nothing
        End If
    End Function

    Public Shared Function CreatePredicate(o As ICommonBusinessItem) As PredicateBase
        Return New Predicate(o)
    End Function

    Public Shared Function CreatePredicate(o As ObjetoFiltrado) As PredicateBase
        Return New Predicate(o)
    End Function

    ''' <summary>
    ''' Expressions that report IsMultiPredicate become a MultiPredicate. Every other expression is
    ''' parsed by the single-predicate constructor that takes an IExpression.
    ''' </summary>
    Public Shared Function CreatePredicate(p As Sydadex.Sql.IExpression) As PredicateBase
        If p.IsMultiPredicate Then
            Return New MultiPredicate(p)
        Else
            p.IsPredicate()
            Return New Predicate(p)
        End If
    End Function

#End Region

#Region "Propiedades de la Clase"

    ''' <summary>
    ''' Interface view over Expresiones. The setter refills the existing collection through
    ''' AsignarExpresiones instead of replacing it, so the collection built with this predicate as
    ''' owner is kept.
    ''' </summary>
    Public Property Expressions As IEnumerable(Of Sydadex.Sql.IExpression) Implements IQueryPredicate.Expressions
        Get
            Return Me.Expresiones
        End Get
        Set(value As IEnumerable(Of Sydadex.Sql.IExpression))
            Me.Expresiones.AsignarExpresiones(value)
        End Set
    End Property

    Public Property Expresiones As Expresiones

    ''' <summary>
    ''' After the base handles the change, each right-hand expression and the nested clause are also
    ''' moved to the new catalog, so later rendering uses one catalog throughout. The
    ''' null-conditional skips a cleared WhereClause.
    ''' </summary>
    Protected Overrides Sub ProcessNewCatalog(newCatalog As ICommonCatalog)
        MyBase.ProcessNewCatalog(newCatalog)
        Expresiones.ForEach(Sub(exp) exp.ChangeCatalog(newCatalog))
        Me.WhereClause?.ChangeCatalog(newCatalog)
    End Sub

    ''' <summary>
    ''' For a predefined predicate, one whose business item is marked as a filter, the getter
    ''' reports NotDefined whatever is stored. The readable strings then show only the left part.
    ''' </summary>
    Public Property [Operator] As Sydadex.Sql.OperatorType
        Get
            If EsPredicadoPredefinido() Then
                Return OperatorType.NotDefined
            Else
                Return _Operator
            End If
        End Get
        Set(value As OperatorType)
            _Operator = value
            ' Giving a predefined predicate a real operator clears Value.
            ' AdaptarColeccionSegunOperador then lets the expression list reshape for the new
            ' operator, and it runs on every assignment.
            If EsPredicadoPredefinido() AndAlso value <> OperatorType.NotDefined Then
                Me.Value = Nothing
            End If
            Me.Expresiones.AdaptarColeccionSegunOperador()
        End Set
    End Property
    Private _Operator As Sydadex.Sql.OperatorType

    Public Property FilterType As Sydadex.Sql.FilterType
        Get
            Return _FilterType
        End Get
        Set(value As FilterType)
            _FilterType = value
        End Set
    End Property
    Private _FilterType As Sydadex.Sql.FilterType

    ''' <summary>
    ''' The setter unhooks the old clause before replacing it, so its events no longer reach this
    ''' predicate. A new clause gets this predicate as its parent and has its RequestUpdateEvent
    ''' forwarded through RaiseExpressionChanged. Assigning Nothing resets FilterType to Select.
    ''' </summary>
    Public Property WhereClause As MultiPredicateBase
        Get
            Return _WhereClause
        End Get
        Protected Set(value As MultiPredicateBase)
            If _WhereClause IsNot Nothing Then
                RemoveHandler WhereClause.RequestUpdateEvent, AddressOf RaiseExpressionChanged
            End If
            _WhereClause = value
            If value IsNot Nothing Then
                Me.WhereClause.ParentExpression = Me
                AddHandler WhereClause.RequestUpdateEvent, AddressOf RaiseExpressionChanged
            Else
                Me.FilterType = FilterType.Select
            End If
        End Set
    End Property
    Private _WhereClause As MultiPredicateBase

#End Region

    ''' <summary>
    ''' Defaults are the Select operator, an empty MultiPredicate as where clause, and FilterType
    ''' Where. FilterType is set again after WhereClause, so the final value is Where.
    ''' </summary>
    Public Sub New()
        Me.Expresiones = New Expresiones(Me)
        ' Writing the field skips the Operator setter, so neither the predefined check nor
        ' AdaptarColeccionSegunOperador runs during construction.
        _Operator = OperatorType.Select
        FilterType = FilterType.Select
        WhereClause = New MultiPredicate()
        FilterType = FilterType.Where
    End Sub

    ''' <summary>
    ''' An item whose definition is a measure starts as "equal to 0" with the Equal operator and a
    ''' 0.0 expression. Other items keep Select and have no expressions.
    ''' </summary>
    Public Sub New(obj As ICommonBusinessItem)
        Me.New()
        Value = obj
        If obj.Definition.IsMeasure(FindEngineContext()) Then
            [Operator] = OperatorType.Equal
            Me.Expresiones.AddNewExpression(New SydadexExpression(0R))
        End If
    End Sub

    Public Sub New(objf As ObjetoFiltrado)
        Me.New(objf.Objeto)
        ' A single DBNull filter means "is empty", with no expressions. Exactly one other value
        ' gives Select. Zero or several values give ContainsAll, e.g. {"A","B"} becomes
        ' ContainsAll with two expressions.
        If objf.Filtros.Count = 1 AndAlso objf.Filtros.Single Is DBNull.Value Then
            [Operator] = OperatorType.Empty
        Else
            Me.Operator = If(objf.Filtros.Count = 1, OperatorType.Select, OperatorType.ContainsAll)
            Me.Expresiones.AsignarExpresiones(objf.Filtros)
        End If
    End Sub

    Public Sub New(p As Sydadex.Sql.IExpression)
        Me.New
        ' The left operand is preferred. An "is in subquery" predicate without one leaves
        ' Value as Nothing, and RenreVo then yields "***" unless the operator is Exists or
        ' NotExists.
        If p.LeftOperand IsNot Nothing Then
            Me.Value = p.LeftOperand
        ElseIf p.IsPredicateIsInSubquery = False Then
            Me.Value = p
        End If
        Me.Operator = p.PredicateOperator
        ' The order matters: RenreVo and GetExpressionsAsString take the first expression as
        ' the lower bound and the last as the upper bound.
        If p.IsPredicateBetween Then
            Me.Expresiones.AddNewExpression(p.RightOperandBetween1)
            Me.Expresiones.AddNewExpression(p.RightOperandBetween2)
        ElseIf p.IsPredicateThat Then
            ' The nested condition is wrapped as the only expression. GetExpressionsAsString later
            ' casts Expresiones.Single to MultiPredicate when the operator is a "that" operator.
            Me.Expresiones.AddNewExpression(New MultiPredicate(p.PredicateThat))
        ElseIf p.IsPredicateInSubquery Then
            Me.Expresiones.AddNewExpression(p.InSubquery)
        ElseIf p.IsPredicateIsInSubquery Then
            Me.Expresiones.AddNewExpression(p.IsInSubquery)
        ElseIf p.IsPredicateIn OrElse p.IsStringComparisionListPredicate Then
            ' Each list item becomes its own expression, and RenreVo later joins their SQL with
            ' commas.
            For Each item In p.ExpressionListItems
                Me.Expresiones.AddNewExpression(item)
            Next
        ElseIf p.RightOperand IsNot Nothing Then
            Me.Expresiones.AddNewExpression(p.RightOperand)
        End If
    End Sub

    ''' <summary>
    ''' True when there is no clause, the clause has no predicates, or every predicate is disabled.
    ''' For example, two predicates that both have IsEnabled False count as empty.
    ''' </summary>
    Public Function WhereClauseIsNullOrEmpty() As Boolean
        If Me.WhereClause Is Nothing OrElse Me.WhereClause.Predicados.Count = 0 Then
            Return True
        End If
        Return Me.WhereClause.Predicados.Where(Function(p) p.IsEnabled).Count = 0
    End Function

    ''' <summary>
    ''' With no where clause the value passes through unchanged. A filtered expression sets
    ''' FilterType from the expression and rebuilds the clause only when its filter differs. Any
    ''' other value clears the clause's predicates.
    ''' </summary>
    Protected Overrides Function ProcessNewValue(value As Object) As Object
        If Me.WhereClause Is Nothing Then
            Return value
        End If
        If TypeOf value Is Sydadex.Sql.IExpression AndAlso CType(value, IExpression).ExpressionFilter IsNot Nothing Then
            Dim expression = CType(value, Sydadex.Sql.IExpression)

            Dim expressionFilter As Sydadex.Sql.IExpression = expression.ExpressionFilter
            ' The current clause's SQL is parsed against the incoming expression's catalog and
            ' rendered again. Both sides are therefore compared in the same normalized form, so an
            ' equivalent filter does not trigger UpdateMultiPredicate.
            Dim whereClauseSqlString = If(Me.WhereClause.IsNullOrEmpty(), Nothing, Me.WhereClause.RenreVo.TryToExpression(expression.Catalog)?.RenreVo)
            Me.FilterType = expression.ExpressionFilterType
            If whereClauseSqlString Is Nothing OrElse Not whereClauseSqlString.EsEquivalente(CType(expressionFilter.RenreVo, String).ToExpression(expression.Catalog).RenreVo) Then
                Me.WhereClause.UpdateMultiPredicate(expressionFilter)
            End If
        Else
            Me.WhereClause.Predicados.Clear()
        End If
        ' The stored Value is the bare filtered expression. Its filter survives only in
        ' WhereClause, so it is not wrapped twice when RenreVo adds the clause again.
        If TypeOf value Is Sydadex.Sql.IExpression AndAlso CType(value, IExpression).ExpressionFiltered IsNot Nothing Then
            value = CType(value, IExpression).ExpressionFiltered
        End If
        Return value
    End Function

    ''' <summary>
    ''' Measures get 0.0 as their default value. Every other left operand gets the SelectAll value.
    ''' </summary>
    Public Sub AddDefaultExpression()
        If EsPredicadoDeIndicador() Then
            Me.Expresiones.AddNewExpression(New SydadexExpression(0R))
        Else
            Me.Expresiones.AddNewExpression(New SydadexExpression(Sydadex.Sql.SelectAll.Value))
        End If
    End Sub

#Region "Predicados Predefinidos & Predicados de Indicadores "

    Public Function EsPredicadoPredefinido()
        Return Me.BusinessItem IsNot Nothing AndAlso Me.BusinessItem.EsFiltro
    End Function

    Public Function EsPredicadoDeIndicador() As Boolean
        Return Me.LeftOperand.IsMeasure(FindEngineContext())
    End Function

#End Region


#Region "ToReadableString"

    Public ReadOnly Property ExpresionesComoString As String
        Get
            Return GetExpressionsAsString(True)
        End Get
    End Property
#End Region

#Region "IQueryPredicate"

    ''' <summary>
    ''' The getter turns Value into SQL text with ObjectToSqlFormat and parses it in the current
    ''' Catalog. It returns Nothing while Value is unset.
    ''' </summary>
    Private Property IQuery_LeftPart As Sydadex.Sql.IExpression Implements IQueryPredicate.LeftPart
        Get
            If Value IsNot Nothing Then
                Return ExtensionesGenerales.ObjectToSqlFormat(Value).ToExpression(Catalog)
            End If
            Return Nothing
        End Get
        Set(value As Sydadex.Sql.IExpression)
            Me.Value = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns Nothing rather than an empty sequence when there are no subpredicates.
    ''' The setter builds a fresh MultiPredicate, which the WhereClause setter then wires up.
    ''' </summary>
    Private Property IQuery_LeftPartPredicates As IEnumerable(Of IQueryPredicateBase) Implements IQueryPredicate.LeftPartPredicates
        Get
            If Me.WhereClause Is Nothing OrElse Me.WhereClause.SubPredicates.Count = 0 Then
                Return Nothing
            Else
                Return Me.WhereClause.SubPredicates
            End If
        End Get
        Set(value As IEnumerable(Of IQueryPredicateBase))
            Me.WhereClause = New MultiPredicate(value)
        End Set
    End Property

    ''' <summary>
    ''' Exists and NotExists render only the subquery, passing the SQL of the single expression to
    ''' the pattern; SingleOrDefault throws if there is more than one. Otherwise, with a where
    ''' clause present, a left operand without a business item is put in parentheses: left X, filter
    ''' type F and clause C give "(X) F (C)". With a business item the same inputs give "X F (C)".
    ''' </summary>
    Public Overrides Function RenreVo() As String
        If {OperatorType.Exists, OperatorType.NotExists}.Contains([Operator]) Then
            Return [Operator].ApplyPatternTo(Me.ValoresEnSql.SingleOrDefault)

        ElseIf Me.Value Is Nothing Then
            Return "***"
        Else
            Dim leftOperandSql = MyBase.RenreVo

            Dim whereClauseHasPredicates = Not WhereClauseIsNullOrEmpty()
            If whereClauseHasPredicates AndAlso Me.BusinessItem Is Nothing Then
                leftOperandSql = String.Format("({0}) {1} ({2})", leftOperandSql, FilterType.RenreVo, Me.WhereClause.RenreVo)
            ElseIf whereClauseHasPredicates Then
                leftOperandSql = String.Format("{0} {1} ({2})", leftOperandSql, FilterType.RenreVo, Me.WhereClause.RenreVo)
            End If

            ' Between uses the first and last values as bounds. No values pass an empty string to
            ' the pattern. Any other case joins the values without spaces, e.g. 1, 2 and 3 become
            ' "1,2,3".
            Dim rightPartOfExpresionSql As List(Of String) = ValoresEnSql.ToList
            If [Operator] = OperatorType.Between And rightPartOfExpresionSql.Count > 0 Then
                Return [Operator].ApplyPatternTo(leftOperandSql, rightPartOfExpresionSql.First, rightPartOfExpresionSql.Last)
            Else
                If rightPartOfExpresionSql.Count = 0 Then
                    Return [Operator].ApplyPatternTo(leftOperandSql, String.Empty)
                Else
                    Dim rightPartOfExpresionSqlString = String.Join(",", rightPartOfExpresionSql)
                    Return [Operator].ApplyPatternTo(leftOperandSql, rightPartOfExpresionSqlString)
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Readable left part. The where clause's normalized text is appended only while at least one
    ''' of its predicates is enabled.
    ''' </summary>
    Public Function LeftPartLegible(Optional localized As Boolean = True) As String
        Dim bLegible = MyBase.ToReadableString(localized)

        If Not WhereClauseIsNullOrEmpty() Then
            Return String.Format("{0} {1}", bLegible, Me.WhereClause.NormalizarPorElPrimerFiltro)
        Else
            Return bLegible
        End If
    End Function

    ''' <summary>
    ''' A subquery operator with an empty left part lists the subquery's useful dimension aliases
    ''' after the Filter literal. Subquery or "that" operators with a left part show Filter followed
    ''' by that text. Other operators show the left part, the lowercased operator description and
    ''' the values, while NotDefined shows the left part alone.
    ''' </summary>
    Public Overrides Function ToReadableString(Optional localized As Boolean = True) As String
        Dim bLegible = LeftPartLegible(localized)
        Dim result As String = String.Empty
        If Me.[Operator].EsSubConsulta AndAlso bLegible.IsNullOrEmpty Then
            Dim cols = CType(Me.Expresiones.Single.Value, Query).Columns.DimensionesUtiles.Select(Function(col) col.Alias).Join(", ")
            result = String.Format("{0} {1}", Language.Literals.Filter, cols)
        ElseIf Me.[Operator].EsQue OrElse Me.[Operator].EsSubConsulta Then
            result = String.Format("{0} {1}", Language.Literals.Filter, bLegible)
        Else
            If Not Me.[Operator] = OperatorType.NotDefined Then
                Dim bOperador = Me.[Operator].Description
                bOperador = bOperador?.ToLowerInvariant
                Dim bResto = GetExpressionsAsString(localized)

                result = String.Format("{0} {1} {2}", bLegible, bOperador, bResto)
            Else
                result = bLegible
            End If
        End If
        Return AddInvertedIconIfNeeded(result)
    End Function

    ''' <summary>
    ''' For Select and ContainsAll, numeric or boolean items show the left part before the values. A
    ''' single non-variable expression whose value equals the empty string uses the ParameterEmpty
    ''' literal. Any other case shows the values alone, and other operators fall back to the full
    ''' readable string.
    ''' </summary>
    Public Overrides Function ToShortReadableString(Optional localized As Boolean = True) As String
        Dim result As String = String.Empty

        If [Operator] = OperatorType.Select Or [Operator] = OperatorType.ContainsAll Then
            If (Me.BusinessItem?.GetDataType.IsNumericOrBooleanType).ByDefaultFalse Then
                result = String.Format("{0} {1}", Me.LeftPartLegible(localized), Me.GetExpressionsAsString(localized))
            ElseIf Me.Expresiones.Count = 1 AndAlso Me.Expresiones.Single.IsUsingSqlVariables = False AndAlso String.Empty.IsEqual(Me.Expresiones.Single.GetExpressionValue) Then
                result = String.Format(Language.Literals.ParameterEmpty, Me.LeftPartLegible(localized))
            Else
                result = GetExpressionsAsString(localized)
            End If
            Return AddInvertedIconIfNeeded(result)
        Else
            Return Me.ToReadableString(localized)
        End If
    End Function

    ''' <summary>
    ''' Column names use the values alone for Select and ContainsAll, the left part for NotDefined,
    ''' and the short readable string for any other operator.
    ''' </summary>
    Public Overrides Function ShortStringForColumnName(localized As Boolean) As String
        If [Operator] = OperatorType.Select Or [Operator] = OperatorType.ContainsAll Then
            Return GetExpressionsAsString(localized)
        ElseIf [Operator] = OperatorType.NotDefined Then
            Return LeftPartLegible(localized)
        Else
            Return Me.ToShortReadableString(localized)
        End If
    End Function

    ''' <summary>
    ''' Each value is formatted with the business item's display pattern, or "{0}" when there is no
    ''' item. The Select is lazy, so formatting runs only in the branches that enumerate exprs. For
    ''' a "between" operator, values 1 and 10 give ParameterAndParameter filled with 1 and 10.
    ''' </summary>
    Private Function GetExpressionsAsString(localized As Boolean) As String
        If Me.Expresiones.Count = 0 Then
            Return String.Empty
        End If

        Dim exprformat As String
        If Me.BusinessItem IsNot Nothing Then
            exprformat = Me.BusinessItem.DisplayFormat(FindEngineContext()).DisplayFormatToFormatPattern
        Else
            exprformat = "{0}"
        End If
        Dim exprs = Me.Expresiones.Select(Function(e) e.ValorToString(exprformat))

        If [Operator].EsSubConsulta Then
            ' The single expression must hold a Query. Its column aliases are listed, and the
            ' query's predicates are added through ParameterFilteredByParameter only when their
            ' readable text is not empty.
            Dim q = CType(Me.Expresiones.Single.Value, Query)
            Dim cols = q.Columns.Select(Function(c) c.Alias)
            Dim filt = q.Predicates.ToReadableString(localized)
            Dim joinCols = String.Join(", ", cols)
            If filt.IsNullOrEmpty Then
                Return joinCols
            Else
                Return String.Format(Language.Literals.ParameterFilteredByParameter, joinCols, filt)
            End If
        ElseIf [Operator].EsQue Then
            Return CType(Me.Expresiones.Single, MultiPredicate).ToReadableString(localized)
        ElseIf [Operator].EsEntre Then
            Return String.Format(Language.Literals.ParameterAndParameter, exprs.FirstOrDefault, exprs.LastOrDefault)
        Else
            Return String.Join(", ", exprs)
        End If
    End Function

    ''' <summary>
    ''' Lazily yields the SQL of each expression in order, and yields nothing when Expresiones is
    ''' Nothing.
    ''' </summary>
    Private Iterator Function ValoresEnSql() As IEnumerable(Of String)
        If Me.Expresiones IsNot Nothing Then
            For Each exp As SydadexExpression In Me.Expresiones
                Yield exp.RenreVo
            Next
        End If
    End Function

#End Region

End Class

''' <summary>
''' Stands for whichever of its Options is currently selected. SQL and both readable strings come
''' from CurrentPredicate.
''' </summary>
Public Class SelectorPredicate
    Inherits PredicateBase
    Implements IQuerySelectorPredicate

#Region "Properties"

    Private Property IQuery_Options As IEnumerable(Of IQueryPredicateBase) Implements IQuerySelectorPredicate.Options
        Get
            Return Options
        End Get
        Set(value As IEnumerable(Of IQueryPredicateBase))
            ' Replaces the contents of Options in place, casting each incoming predicate to
            ' PredicateBase.
            Options.ReplacePredicates(value.Cast(Of PredicateBase))
        End Set
    End Property

    Public ReadOnly Property Options As New Predicados(Me)

    ''' <summary>
    ''' Changing the selection notifies listeners, because every rendered string depends on
    ''' CurrentPredicate.
    ''' </summary>
    Public Property SelectedIndex As Integer
        Get
            Return _SelectedIndex
        End Get
        Set(value As Integer)
            _SelectedIndex = value
            Me.NotifySomePropertiesMightHaveChanges(Me, EventArgs.Empty)
        End Set
    End Property
    Private _SelectedIndex As Integer

    Public ReadOnly Property CurrentPredicate As PredicateBase
        Get
            ' With no options, RenreVo and both readable strings return Nothing.
            If Options.IsNullOrEmpty Then
                Return Nothing
            ElseIf SelectedIndex >= Options.Count Then
                Return Options.LastOrDefault
            Else
                Return Options(SelectedIndex)
            End If
        End Get
    End Property
#End Region

    Public Overrides ReadOnly Property ShortReadableString As String
        Get
            Return Me.CurrentPredicate?.ShortReadableString
        End Get
    End Property

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Every option is moved to the new catalog, not only the selected one, so a later change of
    ''' selection renders against the same catalog.
    ''' </summary>
    Protected Overrides Sub ProcessNewCatalog(newCatalog As ICommonCatalog)
        MyBase.ProcessNewCatalog(newCatalog)
        Me.Options.ForEach(Sub(p) p.ChangeCatalog(newCatalog))
    End Sub

#Region "Sql & Readable String"

    Public Overrides Function RenreVo() As String
        Return Me.CurrentPredicate?.RenreVo
    End Function

    Public Overrides Function ToReadableString(Optional localized As Boolean = True) As String
        Return Me.CurrentPredicate?.ToReadableString(localized)
    End Function

    Public Overrides Function ToShortReadableString(Optional localized As Boolean = True) As String
        Return Me.CurrentPredicate?.ToShortReadableString(localized)
    End Function

#End Region

End Class
