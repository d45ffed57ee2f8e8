' Builds syntax-tree nodes for predicates, boolean combinations and arithmetic expressions as the
' grammar parser reduces each rule. Each override receives the reduced rule's child tokens in
' grammar order and returns the object that stands for them in later reductions. Optional NOT
' markers are first reduced to Boolean values by the Not rules, and the predicate rules then read
' those Booleans back at fixed positions and combine them. Most "advanced" rules forward to their
' plain counterpart or repeat its body, so the two rule families produce the same node types.
Imports Sydadex.Sql.GoldParser
Partial Friend Class RenreVoParser
    Inherits TemplateParser

    ''' <summary>
    ''' Hands the whole token sequence to ScriptNodeList(Of Expression).Nuevo, which gathers the
    ''' comma-separated items; the Expressionlist_Comma rule below does the same.
    ''' </summary>
    Protected Overrides Function CreateRule_Expressionorpredicatelist_Comma(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return ScriptNodeList(Of Expression).Nuevo(Tokens)
    End Function

    ''' <summary>
    ''' A lone expression or predicate needs no wrapper, so its single child node is passed up
    ''' unchanged.
    ''' </summary>
    Protected Overrides Function CreateRule_Expressionorpredicate(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    ''' <summary>
    ''' Chains AND terms left to right. For "a AND b AND c", the reduction "a AND b" finds no
    ''' PredicateList in front and builds a new two-item list; the next reduction finds that list as
    ''' its first item and extends it with c through Nuevo instead of nesting a new list.
    ''' </summary>
    Protected Overrides Function CreateRule_Expressionorpredicate_And(Tokens As IEnumerable(Of Token), config As Config) As Object
        Dim Lista = TryCast(Tokens.FirstItem, PredicateList)
        If Lista Is Nothing Then
            Return New PredicateList(Tokens.FirstItem, Tokens.LastItem, TiposUnionFiltros.AND)
        Else
            Return PredicateList.Nuevo(Lista, Tokens.LastItem, TiposUnionFiltros.AND)
        End If
    End Function

    ''' <summary>
    ''' Same chaining as the AND rule, tagged with TiposUnionFiltros.OR. A chain such as "a AND b OR
    ''' c" reaches here with the AND list as its first item and is extended with OR.
    ''' </summary>
    Protected Overrides Function CreateRule_Expressionorpredicate_Or(Tokens As IEnumerable(Of Token), config As Config) As Object
        Dim Lista = TryCast(Tokens.FirstItem, PredicateList)
        If Lista Is Nothing Then
            Return New PredicateList(Tokens.FirstItem, Tokens.LastItem, TiposUnionFiltros.OR)
        Else
            Return PredicateList.Nuevo(Lista, Tokens.LastItem, TiposUnionFiltros.OR)
        End If
    End Function

    Protected Overrides Function CreateRule_Predicateadvanced_Is_Distinct_From(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return CreateRule_Predicate_Is_Distinct_From(Tokens, config)
    End Function

    ''' <summary>
    ''' Unlike the Expressionorpredicate rules, this rule does not check whether the first item is a
    ''' PredicateList; it passes the item straight to Nuevo together with the last item.
    ''' </summary>
    Protected Overrides Function CreateRule_Predicateconcat_Or(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return PredicateList.Nuevo(Tokens.FirstItem, Tokens.LastItem, TiposUnionFiltros.OR)
    End Function

    ''' <summary>
    ''' Starts a predicate concatenation by wrapping the first child, read as an Expression, in a
    ''' one-item PredicateList.
    ''' </summary>
    Protected Overrides Function CreateRule_Predicateconcat(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return New PredicateList(Tokens.Item(Of Expression)(0))
    End Function

    ''' <summary>
    ''' The optional NOT marker becomes a Boolean: True when the keyword is present here, and False
    ''' from the empty alternative below. Predicate rules read these values back with Item(Of
    ''' Boolean).
    ''' </summary>
    Protected Overrides Function CreateRule_Not_Not(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return True
    End Function

    Protected Overrides Function CreateRule_Not(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return False
    End Function

    ''' <summary>
    ''' Positions 0 and 2 hold the Booleans from the two optional NOT slots, and position 1 holds
    ''' the operand. XOR lets a single NOT negate while two cancel out: for "NOT a NOT LIKE b", True
    ''' Xor True = False. The pattern is read from position 4.
    ''' </summary>
    Protected Overrides Function CreateRule_Predicate_Like(Tokens As IEnumerable(Of Token), config As Config) As Object
        Dim NotOptional = Tokens.Item(Of Boolean)(0) Xor Tokens.Item(Of Boolean)(2)
        Return New LikePredicate(Tokens.Item(1), NotOptional, Tokens.Item(4))
    End Function

    Protected Overrides Function CreateRule_Predicateadvanced_Like(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return CreateRule_Predicate_Like(Tokens, config)
    End Function

    ''' <summary>
    ''' Reduces the optional EXCLUSIVE marker to a Boolean: False when it is absent and True when it
    ''' is present in the alternative below.
    ''' </summary>
    Protected Overrides Function CreateRule_Exclusiveoptional(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return False
    End Function

    Protected Overrides Function CreateRule_Exclusiveoptional_Exclusive(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return True
    End Function

    ''' <summary>
    ''' Uses the same XOR handling of the two NOT flags as LIKE. Positions 4, 5, 7 and 8 are passed
    ''' to BetweenPredicate, and positions 3 and 6 are not.
    ''' </summary>
    Protected Overrides Function CreateRule_Predicate_Between_And(Tokens As IEnumerable(Of Token), config As Config) As Object
        Dim NotOptional = Tokens.Item(Of Boolean)(0) Xor Tokens.Item(Of Boolean)(2)
        Return New BetweenPredicate(Tokens.Item(1), NotOptional, Tokens.Item(4), Tokens.Item(5), Tokens.Item(7), Tokens.Item(8))
    End Function

    Protected Overrides Function CreateRule_Predicateadvanced_Between_And(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return CreateRule_Predicate_Between_And(Tokens, config)
    End Function

    ''' <summary>
    ''' With IS at position 2, the second NOT flag sits at position 3, so "a IS NOT NULL" gives
    ''' False Xor True = True. The Undefined and Select-all rules below use the same layout.
    ''' </summary>
    Protected Overrides Function CreateRule_Predicate_Is_Null(Tokens As IEnumerable(Of Token), config As Config) As Object
        Dim NotOptional = Tokens.Item(Of Boolean)(0) Xor Tokens.Item(Of Boolean)(3)
        Return New IsNullPredicate(Tokens.Item(1), NotOptional)
    End Function

    Protected Overrides Function CreateRule_Predicate_Is_Undefined(Tokens As IEnumerable(Of Token), config As Config) As Object
        Dim NotOptional = Tokens.Item(Of Boolean)(0) Xor Tokens.Item(Of Boolean)(3)
        Return New IsUndefined(Tokens.Item(1), NotOptional)
    End Function

    Protected Overrides Function CreateRule_Predicate_Is_Select_all(Tokens As IEnumerable(Of Token), config As Config) As Object
        Dim NotOptional = Tokens.Item(Of Boolean)(0) Xor Tokens.Item(Of Boolean)(3)
        Return New IsSelectAll(Tokens.Item(1), NotOptional)
    End Function

    Protected Overrides Function CreateRule_Predicateadvanced_Is_Null(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return CreateRule_Predicate_Is_Null(Tokens, config)
    End Function

    Protected Overrides Function CreateRule_Predicateadvanced_Is_Undefined(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return CreateRule_Predicate_Is_Undefined(Tokens, config)
    End Function

    Protected Overrides Function CreateRule_Predicateadvanced_Is_Select_all(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return CreateRule_Predicate_Is_Select_all(Tokens, config)
    End Function

    ''' <summary>
    ''' Position 5 holds the parenthesised list. CType raises InvalidCastException if that node is
    ''' not an ExpressionList, so this rule relies on the grammar placing a list there.
    ''' </summary>
    Protected Overrides Function CreateRule_Predicate_In_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
        Dim NotOptional = Tokens.Item(Of Boolean)(0) Xor Tokens.Item(Of Boolean)(2)
        Dim [In] = CType(Tokens.Item(5), ExpressionList)
        Return New InListPredicate(Tokens.Item(1), NotOptional, [In])
    End Function

    Protected Overrides Function CreateRule_Predicateadvanced_In_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return CreateRule_Predicate_In_Lparen_Rparen(Tokens, config)
    End Function

    ''' <summary>
    ''' This form of IN has a subquery between the parentheses at position 5, cast to
    ''' UnionStatement, and builds an InQueryPredicate instead of an InListPredicate.
    ''' </summary>
    Protected Overrides Function CreateRule_Predicate_In_Lparen_Rparen2(Tokens As IEnumerable(Of Token), config As Config) As Object
        Dim NotOptional = Tokens.Item(Of Boolean)(0) Xor Tokens.Item(Of Boolean)(2)
        Dim UnionSubQuery = CType(Tokens.Item(5), UnionStatement)
        Return New InQueryPredicate(Tokens.Item(1), NotOptional, UnionSubQuery)
    End Function

    ''' <summary>
    ''' This rule reads only one NOT flag, at position 1, and takes the subquery from position 4. No
    ''' left operand is passed to IsInQueryPredicate.
    ''' </summary>
    Protected Overrides Function CreateRule_Predicateadvanced_Is_In_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
        Dim NotOptional = Tokens.Item(Of Boolean)(1)
        Dim UnionSubQuery = CType(Tokens.Item(4), UnionStatement)
        Return New IsInQueryPredicate(NotOptional, UnionSubQuery)
    End Function

    Protected Overrides Function CreateRule_Predicateadvanced_In_Lparen_Rparen2(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return CreateRule_Predicate_In_Lparen_Rparen2(Tokens, config)
    End Function

    Protected Overrides Function CreateRule_Predicate_In(Tokens As IEnumerable(Of Token), config As Config) As Object
        Dim NotOptional = Tokens.Item(Of Boolean)(0) Xor Tokens.Item(Of Boolean)(2)
        Throw New NotImplementedException()
    End Function

    Protected Overrides Function CreateRule_Predicateadvanced_In(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return CreateRule_Predicate_In(Tokens, config)
    End Function

    ''' <summary>
    ''' EXISTS has no left operand, so only the NOT flag at position 0 is read. The subquery comes
    ''' from position 3, just after the opening parenthesis.
    ''' </summary>
    Protected Overrides Function CreateRule_Predicate_Exists_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
        Dim NotOptional = Tokens.Item(Of Boolean)(0)
        Return New ExistsPredicate(Tokens.Item(3), NotOptional)
    End Function

    Protected Overrides Function CreateRule_Predicateadvanced_Exists_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return CreateRule_Predicate_Exists_Lparen_Rparen(Tokens, config)
    End Function

    ''' <summary>
    ''' The NOT flags sit at positions 0 and 3, the subject at position 1, and the parenthesised
    ''' argument at position 5.
    ''' </summary>
    Protected Overrides Function CreateRule_Predicate_That_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
        Dim NotOptional = Tokens.Item(Of Boolean)(0) Xor Tokens.Item(Of Boolean)(3)
        Return New ThatPredicate(Tokens.Item(1), NotOptional, Tokens.Item(5))
    End Function

    Protected Overrides Function CreateRule_Predicateadvanced_That_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return CreateRule_Predicate_That_Lparen_Rparen(Tokens, config)
    End Function

    ''' <summary>
    ''' Comparison operators pass the operator text from token 2 to ComparisonPredicate, together
    ''' with the flag at position 0 and the operands at positions 1 and 3. The flag is not combined
    ''' with any second NOT by XOR.
    ''' </summary>
    Protected Overrides Function CreateRule_Predicate_Gt(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return New ComparisonPredicate(Tokens.Item(Of Boolean)(0), Tokens.Item(1), Tokens.GetString(2), Tokens.Item(3))
    End Function

    Protected Overrides Function CreateRule_Predicateadvanced_Gt(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return CreateRule_Predicate_Gt(Tokens, config)
    End Function

    ''' <summary>
    ''' Among the comparison rules here, only Lt, Lteq and Eq also pass a
    ''' ComparisonAdditionalPredicate, fetched from the tokens by type instead of by position.
    ''' </summary>
    Protected Overrides Function CreateRule_Predicate_Lt(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return New ComparisonPredicate(Tokens.Item(Of Boolean)(0), Tokens.Item(1), Tokens.GetString(2), Tokens.Item(3), Tokens.GetItem(Of ComparisonAdditionalPredicate))
    End Function

    Protected Overrides Function CreateRule_Predicateadvanced_Lt(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return CreateRule_Predicate_Lt(Tokens, config)
    End Function

    Protected Overrides Function CreateRule_Predicate_Lteq(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return New ComparisonPredicate(Tokens.Item(Of Boolean)(0), Tokens.Item(1), Tokens.GetString(2), Tokens.Item(3), Tokens.GetItem(Of ComparisonAdditionalPredicate))
    End Function

    Protected Overrides Function CreateRule_Predicateadvanced_Lteq(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return CreateRule_Predicate_Lteq(Tokens, config)
    End Function

    ''' <summary>
    ''' Same five-argument form as Lt: the flag at position 0, the operands at positions 1 and 3,
    ''' the operator text at position 2, and the ComparisonAdditionalPredicate looked up by type.
    ''' </summary>
    Protected Overrides Function CreateRule_Predicate_Eq(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return New ComparisonPredicate(Tokens.Item(Of Boolean)(0), Tokens.Item(1), Tokens.GetString(2), Tokens.Item(3), Tokens.GetItem(Of ComparisonAdditionalPredicate))
    End Function

    Protected Overrides Function CreateRule_Predicateadvanced_Eq(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return CreateRule_Predicate_Eq(Tokens, config)
    End Function

    ''' <summary>
    ''' Same four-argument form as Gt, with no ComparisonAdditionalPredicate passed.
    ''' </summary>
    Protected Overrides Function CreateRule_Predicate_Gteq(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return New ComparisonPredicate(Tokens.Item(Of Boolean)(0), Tokens.Item(1), Tokens.GetString(2), Tokens.Item(3))
    End Function

    Protected Overrides Function CreateRule_Predicateadvanced_Gteq(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return CreateRule_Predicate_Gteq(Tokens, config)
    End Function

    Protected Overrides Function CreateRule_Predicate_Ltgt(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return New ComparisonPredicate(Tokens.Item(Of Boolean)(0), Tokens.Item(1), Tokens.GetString(2), Tokens.Item(3))
    End Function

    ''' <summary>
    ''' The operator text is a fixed literal instead of token text, and the argument at position 4
    ''' is wrapped in ExpressionUnary. The two-word ENDS WITH and STARTS WITH forms below take their
    ''' argument one position later, at 5.
    ''' </summary>
    Protected Overrides Function CreateRule_Predicate_Contains(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return New ComparisonPredicate(Tokens.Item(Of Boolean)(0) Xor Tokens.Item(Of Boolean)(2), Tokens.Item(1), "CONTAINS", New ExpressionUnary(Tokens.Item(Of ScriptNode)(4)))
    End Function

    Protected Overrides Function CreateRule_Predicate_Ends_With(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return New ComparisonPredicate(Tokens.Item(Of Boolean)(0) Xor Tokens.Item(Of Boolean)(2), Tokens.Item(1), "ENDS WITH", New ExpressionUnary(Tokens.Item(Of ScriptNode)(5)))
    End Function

    Protected Overrides Function CreateRule_Predicate_Starts_With(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return New ComparisonPredicate(Tokens.Item(Of Boolean)(0) Xor Tokens.Item(Of Boolean)(2), Tokens.Item(1), "STARTS WITH", New ExpressionUnary(Tokens.Item(Of ScriptNode)(5)))
    End Function

    ''' <summary>
    ''' The NOT flags sit at positions 0 and 3 around IS. Because DISTINCT and FROM follow, the
    ''' compared expression lands at position 6.
    ''' </summary>
    Protected Overrides Function CreateRule_Predicate_Is_Distinct_From(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return New ComparisonPredicate(Tokens.Item(Of Boolean)(0) Xor Tokens.Item(Of Boolean)(3), Tokens.Item(1), "IS DISTINCT FROM", Tokens.Item(6))
    End Function

    Protected Overrides Function CreateRule_Predicateadvanced_Contains(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return CreateRule_Predicate_Contains(Tokens, config)
    End Function

    Protected Overrides Function CreateRule_Predicateadvanced_Contains_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return CreateRule_Predicate_Contains_Lparen_Rparen(Tokens, config)
    End Function

    Protected Overrides Function CreateRule_Predicateadvanced_Ends_With_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return CreateRule_Predicate_Ends_With_Lparen_Rparen(Tokens, config)
    End Function

    Protected Overrides Function CreateRule_Predicateadvanced_Starts_With_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return CreateRule_Predicate_Starts_With_Lparen_Rparen(Tokens, config)
    End Function

    ''' <summary>
    ''' The parenthesised forms pass the argument unwrapped. It sits at position 5 for CONTAINS
    ''' (keyword, then parenthesis) and at position 6 for the two-word operators below.
    ''' </summary>
    Protected Overrides Function CreateRule_Predicate_Contains_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return New ComparisonPredicate(Tokens.Item(Of Boolean)(0) Xor Tokens.Item(Of Boolean)(2), Tokens.Item(1), "CONTAINS", Tokens.Item(5))
    End Function

    Protected Overrides Function CreateRule_Predicate_Ends_With_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return New ComparisonPredicate(Tokens.Item(Of Boolean)(0) Xor Tokens.Item(Of Boolean)(2), Tokens.Item(1), "ENDS WITH", Tokens.Item(6))
    End Function

    Protected Overrides Function CreateRule_Predicate_Starts_With_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return New ComparisonPredicate(Tokens.Item(Of Boolean)(0) Xor Tokens.Item(Of Boolean)(2), Tokens.Item(1), "STARTS WITH", Tokens.Item(6))
    End Function

    Protected Overrides Function CreateRule_Predicateadvanced_Ends_With(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return CreateRule_Predicate_Ends_With(Tokens, config)
    End Function

    Protected Overrides Function CreateRule_Predicateadvanced_Starts_With(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return CreateRule_Predicate_Starts_With(Tokens, config)
    End Function

    Protected Overrides Function CreateRule_Predicateadvanced_Ltgt(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return CreateRule_Predicate_Ltgt(Tokens, config)
    End Function

    ''' <summary>
    ''' Same four-argument form as Gt, taking the operator text from token 2.
    ''' </summary>
    Protected Overrides Function CreateRule_Predicate_Exclameq(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return New ComparisonPredicate(Tokens.Item(Of Boolean)(0), Tokens.Item(1), Tokens.GetString(2), Tokens.Item(3))
    End Function

    Protected Overrides Function CreateRule_Predicateadvanced_Exclameq(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return CreateRule_Predicate_Exclameq(Tokens, config)
    End Function

    ''' <summary>
    ''' A leading NOT on a whole predicate wraps the inner node in NegationPredicate. Without it,
    ''' the inner node at position 1 is returned as is, so no wrapper node is added.
    ''' </summary>
    Protected Overrides Function CreateRule_Predicate(Tokens As IEnumerable(Of Token), config As Config) As Object
        If Tokens.Item(Of Boolean)(0) Then
            Return New NegationPredicate(Tokens.Item(1))
        Else
            Return Tokens.Item(1)
        End If
    End Function

    Protected Overrides Function CreateRule_Predicateadvanced(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return CreateRule_Predicate(Tokens, config)
    End Function

    Protected Overrides Function CreateRule_Expressionlist_Comma(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return ScriptNodeList(Of Expression).Nuevo(Tokens)
    End Function

    ''' <summary>
    ''' Wraps a single expression in an ExpressionList, the type the IN rule casts position 5 to.
    ''' </summary>
    Protected Overrides Function CreateRule_Expressionlist(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return New ExpressionList(Tokens.Item(0))
    End Function

    ''' <summary>
    ''' Additive operators build an ExpressionOperation from the left operand, the operator text and
    ''' the right operand. The multiplicative rules further down build ExpressionMult instead, so
    ''' the two levels stay separate node types.
    ''' </summary>
    Protected Overrides Function CreateRule_Expression_Plus(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return New ExpressionOperation(Tokens.Item(0), Tokens.GetString(1), Tokens.Item(2))
    End Function

    Protected Overrides Function CreateRule_Expressionadvanced_Plus(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return New ExpressionOperation(Tokens.Item(0), Tokens.GetString(1), Tokens.Item(2))
    End Function

    Protected Overrides Function CreateRule_Expression_Minus(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return New ExpressionOperation(Tokens.Item(0), Tokens.GetString(1), Tokens.Item(2))
    End Function

    Protected Overrides Function CreateRule_Expressionadvanced_Minus(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return New ExpressionOperation(Tokens.Item(0), Tokens.GetString(1), Tokens.Item(2))
    End Function

    ''' <summary>
    ''' A bare expression or term passes its only child up without wrapping it.
    ''' </summary>
    Protected Overrides Function CreateRule_Expression(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return Tokens.Item(0)
    End Function

    Protected Overrides Function CreateRule_Expressionadvanced(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return Tokens.Item(0)
    End Function

    ''' <summary>
    ''' Times, Div and Percent all share this body; the operator text taken from token 1 is what
    ''' tells the resulting ExpressionMult nodes apart.
    ''' </summary>
    Protected Overrides Function CreateRule_Multexpression_Times(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return New ExpressionMult(Tokens.Item(0), Tokens.GetString(1), Tokens.Item(2))
    End Function

    Protected Overrides Function CreateRule_Multexpressionadvanced_Times(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return New ExpressionMult(Tokens.Item(0), Tokens.GetString(1), Tokens.Item(2))
    End Function

    Protected Overrides Function CreateRule_Multexpression_Div(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return New ExpressionMult(Tokens.Item(0), Tokens.GetString(1), Tokens.Item(2))
    End Function

    Protected Overrides Function CreateRule_Multexpressionadvanced_Div(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return New ExpressionMult(Tokens.Item(0), Tokens.GetString(1), Tokens.Item(2))
    End Function

    Protected Overrides Function CreateRule_Multexpression_Percent(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return New ExpressionMult(Tokens.Item(0), Tokens.GetString(1), Tokens.Item(2))
    End Function

    ''' <summary>
    ''' The advanced Percent form builds the same ExpressionMult as the plain form.
    ''' </summary>
    Protected Overrides Function CreateRule_Multexpressionadvanced_Percent(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return New ExpressionMult(Tokens.Item(0), Tokens.GetString(1), Tokens.Item(2))
    End Function

End Class
