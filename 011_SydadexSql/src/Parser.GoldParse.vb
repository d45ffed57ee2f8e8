' Builds syntax-tree nodes for the expression, function-call, window and FROM parts of an SQL
' grammar. Each override handles one grammar production: it receives that production's
' already-built child symbols as Tokens, reads them by position, and returns the node for the
' parent rule. A rule's return value therefore becomes an item in its parent's Tokens, so Bound
' feeds Start or Between, which feed Framing, Overdefinition, Over and Optionalover, and finally
' Dbfunction or Windowargument. Optional grammar parts reduce to Nothing, and the rules above them
' pass that Nothing through. Token positions count keywords and punctuation too, so editing a
' production means updating the indexes its rule reads.
Imports Sydadex.Sql.GoldParser

Partial Friend Class RenreVoParser
    Inherits TemplateParser

    Protected Overrides Function CreateRule_Multexpression(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' Passes child 0 up unchanged, so this level of the grammar adds no node of its own.
        Return Tokens.Item(0)
    End Function

    Protected Overrides Function CreateRule_Multexpressionadvanced(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return Tokens.Item(0)
    End Function

    Protected Overrides Function CreateRule_Unaryexp_Minus(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' Token 0 is the operator text and token 1 the operand already built as a node. For
        ' example, "-x" becomes ExpressionUnary(x, "-"). The Plus and Tilde rules and the advanced
        ' variants follow the same pattern.
        Dim operador = Tokens.GetString(0)
        Return New ExpressionUnary(CType(Tokens.Item(1), br), operador)
    End Function

    Protected Overrides Function CreateRule_Unaryexpadvanced_Minus(Tokens As IEnumerable(Of Token), config As Config) As Object
        Dim operador = Tokens.GetString(0)
        Return New ExpressionUnary(CType(Tokens.Item(1), br), operador)
    End Function

    Protected Overrides Function CreateRule_Unaryexp_Plus(Tokens As IEnumerable(Of Token), config As Config) As Object
        Dim operador = Tokens.GetString(0)
        Return New ExpressionUnary(CType(Tokens.Item(1), br), operador)
    End Function

    Protected Overrides Function CreateRule_Unaryexpadvanced_Plus(Tokens As IEnumerable(Of Token), config As Config) As Object
        Dim operador = Tokens.GetString(0)
        Return New ExpressionUnary(CType(Tokens.Item(1), br), operador)
    End Function

    Protected Overrides Function CreateRule_Unaryexp_Tilde(Tokens As IEnumerable(Of Token), config As Config) As Object
        Dim operador = Tokens.GetString(0)
        Return New ExpressionUnary(CType(Tokens.Item(1), br), operador)
    End Function

    Protected Overrides Function CreateRule_Unaryexpadvanced_Tilde(Tokens As IEnumerable(Of Token), config As Config) As Object
        Dim operador = Tokens.GetString(0)
        Return New ExpressionUnary(CType(Tokens.Item(1), br), operador)
    End Function

    Protected Overrides Function CreateRule_Unaryexp(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' Here there is no operator: token 0 is the operand and token 1 its Collation, which is
        ' attached to it.
        Dim collate = CType(Tokens.Item(1), Collation)
        Return New ExpressionUnary(CType(Tokens.Item(0), br), collate)
    End Function

    Protected Overrides Function CreateRule_Unaryexpadvanced(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' Tokens are read in order: operand, collation, column filter and USING clause. All four
        ' go into one ExpressionUnary.
        Dim operand = Tokens.Item(Of br)(0)
        ' A bare column name that matches a system function variable is rewritten as a function
        ' value. The tree then treats it as a call rather than as a column reference.
        If TypeOf operand Is ColumnName Then
            Dim cn = CType(operand, ColumnName)
            If Language.SystemFunctionVariables.Contains(cn.Name) Then
                Dim newFunctionName = FunctionName.CreateCustomFunctionName(cn.Name)
                ' If CreateCustomFunctionName returns Nothing, the original ColumnName stays as
                ' the operand, so an unmatched name still parses as a column.
                If newFunctionName IsNot Nothing Then
                    operand = New FunctionValue(newFunctionName)
                End If
            End If
        End If
        Dim collate = CType(Tokens.Item(1), Collation)
        Return New ExpressionUnary(operand, collate, CType(Tokens.Item(2), ColumnFilterClause), CType(Tokens.Item(3), UsingClause))
    End Function

    Protected Overrides Function CreateRule_Value_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
        Dim expressions = Tokens.Item(Of ExpressionList)(1)
        ' A parenthesised list with one item, such as "(a)", becomes a single ExpressionValue.
        ' With two or more items, as in "(a, b)", the whole list is kept as an
        ' ExpressionListValue.
        If expressions.Items.Count = 1 Then
            ' The expression leaves the list: it hangs under the value that holds it now.
            Dim value As New ExpressionValue(expressions.Single)
            value.Expression.Padre = value
            Return value
        Else
            Return New ExpressionListValue(expressions)
        End If
    End Function

    Protected Overrides Function CreateRule_Value_Lparen_Rparen2(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' Parentheses around a SELECT produce a subquery value; token 1 is the statement between
        ' the parentheses.
        Return New SubqueryValue(CType(Tokens.Item(1), SelectStm))
    End Function

    Protected Overrides Function CreateRule_Value(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' This and the other single-child rules below return their only item, so the node built
        ' lower in the grammar reaches the parent unchanged.
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Specialvalue(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Specialvalue2(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Specialvalue3(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    '<Dbfunction> ::= <Dbfunctionname> <Functionarguments> <Optionalover>
    Protected Overrides Function CreateRule_Dbfunction(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' Tokens are read in the order name, arguments, optional OVER clause. The over part is
        ' Nothing when Optionalover2 matched, and FunctionValue.Create receives it as Nothing.
        Dim name = CType(Tokens.Item(0), FunctionName)
        Dim arguments = CType(Tokens.Item(1), FunctionArguments)
        Dim over = CType(Tokens.Item(2), OverWindowClause)

        Return FunctionValue.Create(name, arguments, over)
    End Function

    Protected Overrides Function CreateRule_Dbfunction2(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return Tokens.SingleItem(Of FunctionValue)
    End Function

    '<Dbfunctionname> ::= String_agg Lparen <Arguments> Comma <Withingroup> Rparen
    Protected Overrides Function CreateRule_String_agg_String_agg_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' FirstData reads the keyword's own text, which becomes an AggregationFunctionName. Token
        ' 2 is the argument list and token 4 the WITHIN GROUP part; the comma and parentheses take
        ' the other positions.
        Dim name = Tokens.FirstData(Of String)
        Dim aggregateName = New AggregationFunctionName(name)
        Dim arguments = New FunctionArguments(Tokens.Item(Of ArgumentList)(2))
        Dim grouping = Tokens.Item(Of WithInGroup)(4)

        ' When WITHIN GROUP is absent, CreateRule_Withingroup has returned Nothing, and the
        ' FunctionValue is built with that Nothing.
        Return New FunctionValue(aggregateName, arguments, grouping)
    End Function

    'proyect ::= Withingroup  | Nothing
    Protected Overrides Function CreateRule_Withingroup(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return Nothing
    End Function

    'proyect ::= Within Group Lparen Order By <Orderlist> Rparen
    Protected Overrides Function CreateRule_Withingroup_Within_Group_Lparen_Order_By_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' Token 5 is the order list, after WITHIN, GROUP, "(", ORDER and BY.
        Return New WithInGroup(Tokens.Item(Of OrderByList)(5))
    End Function

    Protected Overrides Function CreateRule_Value2(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Value3(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Value4(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    'proyect ::= Over Lparen <Overdefinition> Rparen
    Protected Overrides Function CreateRule_Over_Over_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' Token 2 is the Overdefinition result. A Nothing there is replaced by a clause whose
        ' partition, order and frame are all Nothing, so "OVER ()" still yields a non-null
        ' OverWindowClause.
        Dim windowClause = Tokens.Item(Of OverWindowClause)(2)
        If windowClause Is Nothing Then
            Return New OverWindowClause(Nothing, Nothing, Nothing)
        Else
            Return windowClause
        End If
    End Function

    Protected Overrides Function CreateRule_Optionalover(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' When OVER is present, the clause built by the Over rule is passed up. When it is absent,
        ' the companion rule below returns Nothing.
        Return Tokens.SingleItem(Of OverWindowClause)
    End Function

    Protected Overrides Function CreateRule_Optionalover2(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return Nothing
    End Function

    '<Overdefinition> ::= <Partitionlist> <Orderlist> <Framing>
    Protected Overrides Function CreateRule_Overdefinition(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' The three parts arrive as partition, order and frame. Each may be Nothing when its
        ' optional rule matched empty.
        Dim partition = Tokens.Item(0)
        Dim order = Tokens.Item(1)
        Dim frame = Tokens.Item(2)
        Return New OverWindowClause(CType(partition, PartitionBy), CType(order, OrderByList), CType(frame, Framing))
    End Function

    '<Foreachclause> ::= Empty
    Protected Overrides Function CreateRule_Foreachclause(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return Nothing
    End Function

    '<Foreachclause> ::= For Each <Expressionlist>
    Protected Overrides Function CreateRule_Foreachclause_For_Each(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' Token 2 is the expression list after the keywords FOR and EACH.
        Return New ForEachClause(CType(Tokens.Item(2), ExpressionList))
    End Function

    'proyect ::= <Foreachclause> <Optionalover>
    Protected Overrides Function CreateRule_Windowargument(Tokens As IEnumerable(Of Token), config As Config) As Object
        Dim eachClause = Tokens.Item(0)
        ' Token 0 is the optional FOR EACH clause and token 1 the optional OVER clause.
        Dim over = Tokens.Item(Of OverWindowClause)(1)
        ' An OVER clause without a definition is not kept in the WindowArgument: its variable is
        ' set to Nothing before construction.
        If over IsNot Nothing AndAlso Not over.HasDefinition Then
            over.Padre = over
            over = Nothing
        End If
        Return New WindowArgument(CType(eachClause, ForEachClause), over)
    End Function

    'proyect ::= Partition
    Protected Overrides Function CreateRule_Partitionword_Partition(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' The rule returns the fixed text "PARTITION BY", whatever the source wrote, and the
        ' PartitionBy rule below does not read it.
        Return "PARTITION BY"
    End Function

    'proyect ::= <Optionalby> | Empty
    Protected Overrides Function CreateRule_Optionalby(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' Both Optionalby forms return Nothing, so whether BY was written leaves no trace in the
        ' tree.
        Return Nothing
    End Function

    'proyect ::= By
    Protected Overrides Function CreateRule_Optionalby_By(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return Nothing
    End Function

    'proyect ::= Empty
    Protected Overrides Function CreateRule_Partitionlist2(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return Nothing
    End Function

    'proyect ::= <Partitionword> <Optionalby> <Columnnameoptionallist>
    Protected Overrides Function CreateRule_Partitionlist(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' Only token 2, the column list, is read. If no columns were written,
        ' Optionalcolumnnamelist2 supplies Nothing and the PartitionBy receives Nothing.
        Dim columns = CType(Tokens.Item(2), ColumnNameList)
        ' The PartitionBy is built from token 2 (PARTITION, optional BY, the column list).
        Return New PartitionBy(columns)
    End Function

    'proyect ::= <Optionalcolumnnamelist>
    Protected Overrides Function CreateRule_Optionalcolumnnamelist(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    'proyect ::= Empty
    Protected Overrides Function CreateRule_Optionalcolumnnamelist2(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return Nothing
    End Function

    'proyect ::= <Frametype> <Framerange>
    Protected Overrides Function CreateRule_Framing(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' A framing normally pairs a ROWS or RANGE type with a range. The fixed forms below (ALL
        ' ROWS, NEXT ROW, PREVIOUS ROW, PREVIOUS ROWS) set the type alone and pass Nothing as the
        ' range.
        Dim type = CType(Tokens.Item(0), FrameType)
        Dim range = CType(Tokens.Item(1), FrameRange)
        Return New Framing(type, range)
    End Function

    Protected Overrides Function CreateRule_Framing2(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' No framing clause reduces to Nothing, which then reaches OverWindowClause as its frame.
        Return Nothing
    End Function

    'proyect ::=  All Rows
    Protected Overrides Function CreateRule_Framing_All_Rows(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return New Framing(FrameType.AllRows, Nothing)
    End Function

    'proyect ::= Next Row
    Protected Overrides Function CreateRule_Framing_Next_Row(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return New Framing(FrameType.NextRow, Nothing)
    End Function

    'proyect ::= Previous Row
    Protected Overrides Function CreateRule_Framing_Previous_Row(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return New Framing(FrameType.PreviousRow, Nothing)
    End Function

    'proyect ::= <Previous> Rows
    Protected Overrides Function CreateRule_Framing_Previous_Rows(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return New Framing(FrameType.PreviousRows, Nothing)
    End Function

    'proyect  ::= Rows
    Protected Overrides Function CreateRule_Frametype_Rows(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' The enum value returned here is cast back to FrameType by CreateRule_Framing.
        Return FrameType.Rows
    End Function

    'proyect ::= Range
    Protected Overrides Function CreateRule_Frametype_Range(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return FrameType.Range
    End Function

    Protected Overrides Function CreateRule_Framerange(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' Both Framerange forms pass up their child, either a FrameRangeStart or a
        ' FrameRangeBetween.
        Return Tokens.Item(0)
    End Function

    Protected Overrides Function CreateRule_Framerange2(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return Tokens.Item(0)
    End Function

    'proyect ::= <Bound>
    Protected Overrides Function CreateRule_Start(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' A single bound defines only the start of the range.
        Dim bound = CType(Tokens.SingleItem, FrameBound)
        Return New FrameRangeStart(bound)
    End Function

    'proyect ::= Between <Bound> And <Bound>
    Protected Overrides Function CreateRule_Between_Between_And(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' Tokens 1 and 3 are the two bounds; BETWEEN and AND take positions 0 and 2.
        Dim bound1 = CType(Tokens.Item(1), FrameBound)
        Dim bound2 = CType(Tokens.Item(3), FrameBound)
        Return New FrameRangeBetween(bound1, bound2)
    End Function

    'proyect ::= Unbounded Preceding
    Protected Overrides Function CreateRule_Bound_Unbounded_Preceding(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' Bounds that carry no row count store -1 as their count.
        Return New FrameBound(FrameBoundType.UnboundedPreceding, -1)
    End Function

    'proyect ::= Integerliteral Preceding
    Protected Overrides Function CreateRule_Bound_Integerliteral_Preceding(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' The literal's text is converted with CInt. For example, "3 PRECEDING" gives
        ' FrameBound(Preceding, 3). Text beyond the Integer range makes CInt throw an
        ' OverflowException.
        Dim entero = Tokens.GetString(0)
        Return New FrameBound(FrameBoundType.Preceding, CInt(entero))
    End Function

    'proyect ::= <Current> Row
    Protected Overrides Function CreateRule_Bound_Current_Row(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return New FrameBound(FrameBoundType.CurrentRow, -1)
    End Function

    'proyect ::=  Integerliteral Following
    Protected Overrides Function CreateRule_Bound_Integerliteral_Following(Tokens As IEnumerable(Of Token), config As Config) As Object
        Dim entero = Tokens.GetString(0)
        ' Works like the PRECEDING form: "2 FOLLOWING" gives FrameBound(Following, 2).
        Return New FrameBound(FrameBoundType.Following, CInt(entero))
    End Function

    'proyect ::= Unbounded Following
    Protected Overrides Function CreateRule_Bound_Unbounded_Following(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return New FrameBound(FrameBoundType.UnboundedFollowing, -1)
    End Function

    'proyect ::= Left
    Protected Overrides Function CreateRule_Specialfunctionname_Left(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' LEFT and RIGHT get their own name types, while REPLACE and CONCAT below use a plain
        ' FunctionName. Each keeps the keyword text as written.
        Return New LeftFunctionName(CStr(Tokens.Data))
    End Function

    'proyect ::= Right
    Protected Overrides Function CreateRule_Specialfunctionname_Right(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return New RightFunctionName(CStr(Tokens.Data))
    End Function

    'proyect ::= Replace
    Protected Overrides Function CreateRule_Specialfunctionname_Replace(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return New FunctionName(CStr(Tokens.Data))
    End Function

    'proyect ::= Concat
    Protected Overrides Function CreateRule_Specialfunctionname_Concat(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return New FunctionName(CStr(Tokens.Data))
    End Function

    ' <Case> ::= Case <Casetype> <Caseswhenlist> <Caseelse> End
    ' ----------------------------------------------------
    ' <CaseSearchedValue> ::= CASE <CaseWhenList> [ ELSE <ExpresionOrResult> ] END 
    '--------------------------------------------------------
    ' <CaseSimpleValue> ::= CASE Expression <caseWhenList> [ ELSE <ExpresionOrResult> ] END 
    '--------------------------------------------------------------------------------
    Protected Overrides Function CreateRule_Case_Case_End(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' Tokens 1, 2 and 3 are passed to CaseValue in order. An absent Casetype or ELSE part
        ' arrives as Nothing from Casetype2 or Caseelse, so a searched CASE has Nothing in the
        ' first position.
        Dim value = CType(Tokens.Item(1), Expression)
        Dim whenlist = Tokens.Item(Of CaseWhenList)(2)
        Dim elseExpresion = CType(Tokens.Item(3), Expression)
        Return New CaseValue(value, whenlist, elseExpresion)
    End Function


    Protected Overrides Function CreateRule_Case_Iflparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' With only a condition, both branch expressions are passed as Nothing. The two overloads
        ' below fill the true branch from token 3 and then the false branch from token 5.
        Dim condition = CType(Tokens.Item(1), PredicateList)
        Dim expresiontrue As Expression = Nothing
        Dim expressionfalse As Expression = Nothing
        Return New IfValue(condition, expresiontrue, expressionfalse)
    End Function


    Protected Overrides Function CreateRule_Case_Iflparen_Comma_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
        Dim condition = CType(Tokens.Item(1), PredicateList)
        Dim expresiontrue = CType(Tokens.Item(3), Expression)
        Dim expressionfalse As Expression = Nothing
        Return New IfValue(condition, expresiontrue, expressionfalse)
    End Function


    Protected Overrides Function CreateRule_Case_Iflparen_Comma_Comma_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
        Dim condition = CType(Tokens.Item(1), PredicateList)
        Dim expresiontrue = CType(Tokens.Item(3), Expression)
        Dim expressionfalse = CType(Tokens.Item(5), Expression)
        Return New IfValue(condition, expresiontrue, expressionfalse)
    End Function

    'proyect ::= As <Simpletype>
    Protected Overrides Function CreateRule_Casetype(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' Passes up the type that follows AS.
        Return Tokens.Item(0)
    End Function

    Protected Overrides Function CreateRule_Casetype2(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return Nothing
    End Function

    'proyect ::= <Casewhenlist> <Casewhen>
    Protected Overrides Function CreateRule_Casewhenlist(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' The list built so far comes from token 1 and the new CaseItem from token 0. Add extends
        ' that same list, and the list itself is returned.
        Dim lista = CType(Tokens.Item(1), CaseWhenList)
        lista.Add(CType(Tokens.Item(0), CaseItem))
        Return lista
    End Function

    'proyect ::= <Casewhen>
    Protected Overrides Function CreateRule_Casewhenlist2(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' The first WHEN starts a new list holding just that item.
        Return New CaseWhenList(CType(Tokens.Item(0), CaseItem))
    End Function

    'proyect ::= When <Logicexpression> Then <Expressionornull> 
    Protected Overrides Function CreateRule_Casewhen_When_Then(Tokens As IEnumerable(Of Token), config As Config) As Object
        Dim condition = CType(Tokens.Item(1), Expression)
        Dim result = CType(Tokens.Item(3), Expression)
        Return New CaseItem(condition, result)
    End Function

    'proyect ::= When <Expression> Then <Expressionornull> 
    Protected Overrides Function CreateRule_Casewhen_Value_When(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' In this form the condition is read from token 3 and the result from token 1.
        Dim condition = CType(Tokens.Item(3), Expression)
        Dim result = CType(Tokens.Item(1), Expression)
        Return New CaseItem(condition, result)
    End Function

    'proyect ::= Else <expressionornull>
    Protected Overrides Function CreateRule_Caseelse_Else(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' Token 1 is the expression after ELSE. The empty form returns Nothing, which CaseValue
        ' receives as its else part.
        Return Tokens.Item(1)
    End Function

    'proyect ::= Empty
    Protected Overrides Function CreateRule_Caseelse(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return Nothing
    End Function

    'proyect ::= Cast Lparen Value As <Simpletype> Rparen
    Protected Overrides Function CreateRule_Specialfunction_Cast_Lparen_As_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' CastValue takes the target type first: token 4 is the type after AS and token 2 the
        ' value.
        Dim [as] = CType(Tokens.Item(4), DataType)
        Dim value = CType(Tokens.Item(2), Expression)
        Return New CastValue([as], value)
    End Function

    'proyect ::= Convert Lparen <simpletype> Comma <logicOrArithmeticexpression> <Style> Rparen
    Protected Overrides Function CreateRule_Specialfunction_Convert_Lparen_Comma_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
        Dim simpleType = CType(Tokens.Item(2), DataType)
        Dim value = CType(Tokens.Item(4), Expression)
        ' When no style is written, CreateRule_Style returns String.Empty, so ConvertValue
        ' receives an empty string.
        Dim style = CStr(Tokens.Item(5))
        Return New ConvertValue(simpleType, value, style)
    End Function

    'proyect ::= <specialfunctionname> <Functionarguments>
    Protected Overrides Function CreateRule_Specialfunction(Tokens As IEnumerable(Of Token), config As Config) As Object
        Dim name = CType(Tokens.Item(0), FunctionName)
        Dim arguments = CType(Tokens.Item(1), FunctionArguments)
        ' Special functions cannot carry an OVER clause here, so Nothing is passed for it.
        Return FunctionValue.Create(name, arguments, Nothing)
    End Function

    'proyect ::= Comma <integerliteral>
    Protected Overrides Function CreateRule_Style_Comma_Integerliteral(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' The style may be an integer read from token 1, the expression at token 1, or an empty
        ' string.
        Return Tokens.GetInteger(1)
    End Function

    'proyect ::= Comma <Expression>
    Protected Overrides Function CreateRule_Style_Comma(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return Tokens.Item(1)
    End Function

    'proyect ::= Empty
    Protected Overrides Function CreateRule_Style(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return String.Empty
    End Function

    'proyect ::= Lparen <Argumentlist> Rparen
    Protected Overrides Function CreateRule_Functionarguments_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' Tokens 1, 2 and 3 supply, in order, a text part, the ArgumentList and the WindowArgument
        ' passed to FunctionArguments.
        Return New FunctionArguments(CStr(Tokens.Item(1)), CType(Tokens.Item(2), ArgumentList), CType(Tokens.Item(3), WindowArgument))
    End Function

    'proyect ::= <Argumentlist> Comma <Argumentitem>
    Protected Overrides Function CreateRule_Argumentlist_Comma(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' The whole token set, the list so far plus the new item, goes to ScriptNodeList.Nuevo,
        ' which returns the combined list.
        Return ScriptNodeList(Of ArgumentItem).Nuevo(Tokens)
    End Function

    'proyect ::= <Argumentitem>
    Protected Overrides Function CreateRule_Argumentlist(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return New ArgumentList(Tokens.Item(Of ArgumentItem)(0))
    End Function

    'proyect ::= Empty
    Protected Overrides Function CreateRule_Argumentlist2(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' Empty parentheses, as in "f()", give an empty ArgumentList instead of Nothing.
        Return New ArgumentList()
    End Function

    'proyect ::= <Expression>
    Protected Overrides Function CreateRule_Argumentitem(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return New ArgumentItem(Tokens.Item(Of Expression)(0))
    End Function

    'proyect ::= Times
    Protected Overrides Function CreateRule_Argumentitem_Times(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' A "*" argument is stored as an ArgumentItem built with True in place of an expression.
        Dim item = New ArgumentItem(True)
        Return item
    End Function

    '<iiffunction> ::= Avgif
    Protected Overrides Function CreateRule_Iiffunction_Avgif(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' Each conditional aggregate keyword maps to one IffFunctions value, which the three
        ' special-function rules below read from token 0.
        Return IffFunctions.AvgIf
    End Function

    Protected Overrides Function CreateRule_Iiffunction_Countif(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return IffFunctions.CountIf
    End Function

    Protected Overrides Function CreateRule_Iiffunction_Iif(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return IffFunctions.Iif
    End Function

    Protected Overrides Function CreateRule_Iiffunction_Maxif(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return IffFunctions.MaxIf
    End Function

    Protected Overrides Function CreateRule_Iiffunction_Minif(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return IffFunctions.MinIf
    End Function

    Protected Overrides Function CreateRule_Iiffunction_Sumif(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return IffFunctions.SumIf
    End Function

    '<specialfunction> ::= <iiffunction> Lparen <logicexpression> Comma <logicexpression> Comma  <valueornull> Rparen
    Protected Overrides Function CreateRule_Specialfunction_Lparen_Comma_Comma_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' The three-argument form reads the condition, the true value and the false value from
        ' tokens 2, 4 and 6, since the commas take the odd positions.
        Dim funcionif = CType(Tokens.Item(0), IffFunctions)
        Dim condition = CType(Tokens.Item(2), Expression)
        Dim expresiontrue = CType(Tokens.Item(4), Expression)
        Dim expressionfalse = CType(Tokens.Item(6), Expression)
        Return New IifValue(funcionif, condition, expresiontrue, expressionfalse)
    End Function

    '<specialfunction> ::= <iiffunction>  Lparen <expresion> Comma <valueornull>  Rparen
    Protected Overrides Function CreateRule_Specialfunction_Lparen_Comma_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
        Dim iffFunction = CType(Tokens.Item(0), IffFunctions)
        ' In the two-argument form the condition is cast to PredicateList, not Expression, and
        ' only the true value is supplied.
        Dim logicexpression = CType(Tokens.Item(2), PredicateList)
        Dim expresiontrue = CType(Tokens.Item(4), Expression)
        Return New IifValue(iffFunction, logicexpression, expresiontrue)
    End Function

    Protected Overrides Function CreateRule_Specialfunction_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
        Dim funcionif = CType(Tokens.Item(0), IffFunctions)
        Dim condition = CType(Tokens.Item(2), Expression)
        ' The one-argument form carries only the function kind and its condition.
        Return New IifValue(funcionif, condition)
    End Function

    Protected Overrides Function CreateRule_Databasename_Identifier(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' The identifier's text becomes the database name.
        Return New DatabaseName(Tokens.Data(Of String))
    End Function

    Protected Overrides Function CreateRule_Fromclause_From_Database(Tokens As IEnumerable(Of Token), config As Config) As Object
        Dim db = Tokens.Item(Of DatabaseName)(2)
        ' When no database name is present, one with an empty name is created. The FromClause
        ' wrapping it is set as its parent and returned, so the name node has a parent link.
        If db Is Nothing Then
            db = New DatabaseName(String.Empty)
            db.Padre = New FromClause(db)
            Return db.Padre
        End If
        Return New FromClause(db)
    End Function

    Protected Overrides Function CreateRule_Fromclause_From_Schema(Tokens As IEnumerable(Of Token), config As Config) As Object
        Dim table = CType(Tokens.Item(2), QueryTable)
        Dim join = CType(Tokens.Item(3), QueryJoinList)
        ' The join list is flagged as a select-from-schema before the FromClause is built, so the
        ' flag is already set when the clause receives it.
        join.IsSelectFromSchema = True
        Return New FromClause(table, join)
    End Function

    Protected Overrides Function CreateRule_Fromclause_From(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' The plain FROM form takes the table list found among the tokens by type, not by
        ' position.
        Return New FromClause(Tokens.GetItem(Of QueryTableList))
    End Function
End Class
