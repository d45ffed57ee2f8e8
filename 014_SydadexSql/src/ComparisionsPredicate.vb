''' <summary>
''' Represents a comparison with an optional NOT. The operator is a relational one or CONTAINS,
''' STARTS WITH, ENDS WITH or IS DISTINCT FROM. It holds a left expression and either a right
''' expression or a right ListValue. ExpressionCode renders it as text: for SQL output, equality can
''' become IS NULL, IN (...) or no text, and string operators become LIKE patterns built by
''' FiltroCadena. Evaluate computes the result in memory through Maths, passing Undefined and DBNull
''' through, and Operator maps the operation text and NOT flag to an OperatorType.
''' </summary>
Friend Class ComparisionsPredicate
    Inherits Predicate

    Friend ReadOnly Operation As String

    Friend ReadOnly RightExpressionList As ListValue

    ''' <summary>
    ''' The type of Right picks the slot it fills: an Expression goes to RightExpression, and
    ''' anything else is cast to ListValue, so a node that is neither makes the CType fail.
    ''' </summary>
    Sub New(useNot As Boolean, Left As Expression, operation As String, Right As ScriptNode)
        MyBase.New(useNot)

        If Left Is Nothing Then Throw New ArgumentNullException(NameOf(Left))
        If Right Is Nothing Then Throw New ArgumentNullException(NameOf(Right))
        If operation.IsNullOrEmpty Then Throw New ArgumentNullException(NameOf(operation))

        Me.LeftExpression = Left
        Me.Operation = operation

        If TypeOf Right Is Expression Then
            Me.RightExpression = CType(Right, Expression)
        Else
            Me.RightExpressionList = CType(Right, ListValue)
        End If

    End Sub

    Friend Overrides Function EsSelectAll(config As Config) As Boolean
        ' True when either side reports EsSelectAll; the right side is consulted only when a right
        ' expression exists.
        Return (Me.LeftExpression IsNot Nothing And Me.LeftExpression.EsSelectAll(config)) Or
               (Me.RightExpression IsNot Nothing AndAlso Me.RightExpression.EsSelectAll(config))
    End Function
    Public Overrides Function ExpressionCode(config As Config) As String

        Dim SqlNot = If(Me.UseNot, "NOT ", "")

        ' Order matters: the three equality rewrites apply only to SQL output and are tested
        ' before the generic paths; the first yields Nothing, so this predicate produces no SQL
        ' text.
        If config.IsSql AndAlso Me.Operation = "=" AndAlso Me.EsSelectAll(config) Then
            Return Nothing
        ElseIf config.IsSql AndAlso Me.Operation = "=" AndAlso Me.RightExpression.IsNull Then
            Return SqlNot & ($"{Me.LeftExpression.Code(config)} IS NULL")
        ElseIf config.IsSql AndAlso Me.Operation = "=" AndAlso Me.RightExpression.EsExpressionList(config) Then
            Dim ExpressionList As List(Of SqlString) = Me.RightExpression _
                                                                 .ExpressionList(config) _
                                                                 .Select(Function(e) CType(e, ScriptNode)) _
                                                                 .Select(Function(e) e.Code(config)) _
                                                                 .ToList()

            ' An empty list cannot form IN (), so the always-false 1=0 is returned instead; for
            ' example, values 1 and 2 give x IN (1,2).
            If ExpressionList.Count = 0 Then
                Return "1=0"
            Else
                Return SqlNot & ($"{Me.LeftExpression.Code(config)} IN ({String.Join(",", ExpressionList)})")
            End If
        ElseIf Not Me.IsStringComparision Then
            ' Relational operators are written with no spaces, so a > b renders as a>b.
            Return SqlNot & ($"{Me.LeftExpression.Code(config)}{Me.Operation}{Me.RightExpression.Code(config)}")
        ElseIf Not config.IsSql Then
            ' Outside SQL the string operator keeps its keyword, spaced, followed by whichever
            ' right operand is present.
            If Me.RightExpressionList Is Nothing Then
                Return SqlNot & ($"{Me.LeftExpression.Code(config)} {Me.Operation} {Me.RightExpression.Code(config)}")
            Else
                Return SqlNot & ($"{Me.LeftExpression.Code(config)} {Me.Operation} {Me.RightExpressionList.Code(config)}")
            End If
        ElseIf Me.Operation = "IS DISTINCT FROM" Then
            ' Spells out a null-aware inequality: true when the values differ or exactly one side
            ' is null.
            Return SqlNot & (String.Format("(({0} <> {1}) OR ({0} IS NULL AND {1} IS NOT NULL) OR ({0} IS NOT NULL AND {1} IS NULL))", Me.LeftExpression.Code(config), Me.RightExpression.Code(config)).EnUnaLinea)

        ElseIf Me.RightExpressionList IsNot Nothing Then
            ' Each list item becomes its own LIKE clause through FiltroCadena.
            Dim Lista As List(Of String) = Me.RightExpressionList.Items.Select(Function(v) Me.FiltroCadena(config, v)).ToList
            If Lista.Count = 1 Then
                Return Lista.Single
            ElseIf Me.UseNot Then
                Return ("(" + Lista.JoinAND() + ")").EnUnaLinea
            Else
                Return ("(" + String.Join(" OR ", Lista) + ")").EnUnaLinea
            End If
        Else
            ' A single right operand must be a constant, since its code text is turned into a LIKE
            ' pattern.
            If Not Me.RightExpression.EsConstante() Then
                Throw New QueryException($"El segbundo operando del operador {Me.Operation} debe ser una cadena literal.", Nothing)
            Else
                Return Me.FiltroCadena(config, Me.RightExpression)
            End If

        End If

    End Function
    Friend Overrides Function Evaluate(config As Config) As Object

        ' Without a right expression, including list-valued comparisons, the result falls through
        ' to Undefined.
        If Me.LeftExpression IsNot Nothing And Me.RightExpression IsNot Nothing Then
            Dim v1 As Object = Me.LeftExpression.Evaluate(config)
            Dim v2 As Object = Me.RightExpression.Evaluate(config)

            ' Undefined is checked before DBNull, so an unknown side keeps the result unknown even
            ' when the other side is null.
            If v1 Is Undefined.Value Or v2 Is Undefined.Value Then
                Return Undefined.Value
            ElseIf v1 Is DBNull.Value Or v2 Is DBNull.Value Then
                Return DBNull.Value

            Else
                Select Case Me.Operation
                    Case "="
                        Return Maths.AreEqual(v1, v2)
                    Case "<"
                        Return Maths.LessThan(v1, v2)
                    Case "<="
                        Return Maths.LessOrEqualThan(v1, v2)
                    Case ">"
                        Return Maths.GreaterThan(v1, v2)
                    Case ">="
                        Return Maths.GreaterOrEqualThan(v1, v2)
                    Case "<>"
                        Return Maths.AreNotEqual(v1, v2)
                    ' STARTS WITH compares the string forms of both values and applies the NOT
                    ' flag itself; the other string operators reach Undefined.
                    Case "STARTS WITH"
                        Dim result = v1.ToString.StartsWith(v2.ToString)
                        If Me.UseNot Then result = Not result
                        Return result
                End Select
            End If

        End If

        Return Undefined.Value

    End Function

    Private Function FiltroCadena(config As Config, cadena As ScriptNode) As String

        ' Strips surrounding single quotes from the generated literal, then adds wildcards:
        ' CONTAINS gets both, STARTS WITH a trailing one, ENDS WITH a leading one, so 'abc' with
        ' ENDS WITH gives %abc.
        Dim Literal As String = cadena.Code(config).SQL.Trim("'"c)

        If Me.Operation <> "ENDS WITH" Then Literal += "%"
        If Me.Operation <> "STARTS WITH" Then Literal = "%" & Literal

        If Me.UseNot Then
            Return $"{Me.LeftExpression.Code(config)} NOT LIKE '{Literal}'"
        Else
            Return $"{Me.LeftExpression.Code(config)} LIKE '{Literal}'"
        End If

    End Function

    ''' <summary>
    ''' Chooses the LIKE/keyword path in ExpressionCode; this match is case-sensitive, unlike
    ''' Operator, which upper-cases the text first.
    ''' </summary>
    Friend Function IsStringComparision() As Boolean
        Return {"CONTAINS", "STARTS WITH", "ENDS WITH", "IS DISTINCT FROM"}.Contains(Me.Operation)
    End Function
    Public Overrides Property [Operator] As OperatorType
        Get

            ' With NOT only the string operators have mapped types; any negated relational
            ' operator yields None.
            If Me.UseNot Then
                Select Case Me.Operation.ToUpperInvariant
                    Case "CONTAINS" : Return OperatorType.NotContains
                    Case "STARTS WITH" : Return OperatorType.NotStartsWith
                    Case "ENDS WITH" : Return OperatorType.NotEndsWith
                    Case "IS DISTINCT FROM" : Return OperatorType.IsNotDistinct
                    Case Else : Return OperatorType.None
                End Select
            Else
                Select Case Me.Operation.ToUpperInvariant
                    Case "CONTAINS" : Return OperatorType.Contains
                    Case "STARTS WITH" : Return OperatorType.StartsWith
                    Case "ENDS WITH" : Return OperatorType.EndsWith
                    Case "IS DISTINCT FROM" : Return OperatorType.IsDistinctFrom

                    ' Both <> and != map to NotEqual.
                    Case "="
                        Return OperatorType.Equal
                    Case ">"
                        Return OperatorType.GreaterThan
                    Case "<"
                        Return OperatorType.LessThan
                    Case "<="
                        Return OperatorType.LessOrEqualThan
                    Case ">="
                        Return OperatorType.GraterOrEqualThan
                    Case "<>"
                        Return OperatorType.NotEqual
                    Case "!="
                        Return OperatorType.NotEqual

                    Case Else : Return OperatorType.None
                End Select
            End If
        End Get
        Set(value As OperatorType)
            Throw New NotImplementedException
        End Set
    End Property

End Class
