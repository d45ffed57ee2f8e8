' Models a binary arithmetic node that both renders SQL text and evaluates itself in memory.
' ExpressionCode joins operand code around the operator. When producing SQL for a calculated
' column, it wraps non-constant operands of additions and subtractions in coalesce.
' EvaluateOperation is shared, and ExpressionMult reuses it for its own evaluation. The
' constructor requires both operands and a non-empty operator.
Imports System.Math
Imports System.Data
Friend Class ExpressionOperation
    Inherits Expression

    Friend LeftExpression As Expression
    Friend Operation As String
    Friend RightExpression As Expression

    Public Overrides Function ExpressionCode(config As Config) As String
        Dim codeRight = RightExpression.Code(config)
        If LeftExpression IsNot Nothing Then
            Dim codeLeft = LeftExpression.Code(config)
            Dim op As String = Operation
            ' With a calculated column in SQL mode and an operator contained in "+-", each
            ' non-constant side is wrapped, so a+b becomes coalesce(a,0)+coalesce(b,0) and a null
            ' operand counts as zero instead of nulling the whole result.
            If config.IsSql AndAlso (EsCalculada() And "+-".Contains(Operation)) Then
                If Not LeftExpression.EsConstante Then
                    codeLeft = $"coalesce({codeLeft},0)"
                End If
                If Not RightExpression.EsConstante Then
                    codeRight = $"coalesce({codeRight},0)"
                End If
                op = Operation.Left(1)
            End If

            Return codeLeft & op & codeRight
        Else
            Return CStr(codeRight)
        End If
    End Function

    Sub New(Left As Expression, operation As String, Right As Expression)
        If Left Is Nothing Then Throw New ArgumentNullException("Left")
        If Right Is Nothing Then Throw New ArgumentNullException("Right")
        If operation.IsNullOrEmpty Then Throw New ArgumentNullException("operation")
        LeftExpression = Left
        Me.Operation = operation
        RightExpression = Right
    End Sub

    Friend Overrides Function Evaluate(config As Config)
        Return EvaluateOperation(LeftExpression, Operation, RightExpression, config)
    End Function

    ''' <summary>
    ''' Only +, -, * and / are computed; any other operator, or an Undefined operand on either side,
    ''' yields Undefined.Value. A missing left operand returns the right operand's value unchanged.
    ''' </summary>
    Public Shared Function EvaluateOperation(exp1 As Expression, Operation As String, exp2 As Expression, config As Config)
        If exp1 Is Nothing Then Return exp2.Evaluate(config)
        If {"+", "-", "*", "/"}.Contains(Operation) Then
            Dim value1 = exp1.Evaluate(config)
            Dim value2 = exp2.Evaluate(config)
            If Not value1 Is Undefined.Value AndAlso Not value2 Is Undefined.Value Then
                ' DBNull operands become Nothing before reaching Maths, and a DataTable operand is
                ' reduced through FirstCellOrDefault, so a table result takes part in the
                ' arithmetic as one value.
                If value1 Is DBNull.Value Then value1 = Nothing
                If value2 Is DBNull.Value Then value2 = Nothing

                If TypeOf value1 Is DataTable Then value1 = CType(value1, DataTable).FirstCellOrDefault
                If TypeOf value2 Is DataTable Then value2 = CType(value2, DataTable).FirstCellOrDefault

                Select Case Operation
                    Case "+"
                        Return Maths.Addition(value1, value2)
                    Case "-"
                        Return Maths.Substraction(value1, value2)
                    Case "*"
                        Return Maths.Multiply(value1, value2)
                    Case "/"
                        Return Maths.Divide(value1, value2)
                End Select
            End If
        End If
        Return Undefined.Value
    End Function

    Private Function EsCalculada() As Boolean
        Return ColumnSource IsNot Nothing AndAlso ColumnSource.IsCalculated
    End Function

    Public Overrides Function IsResultAggregable() As Boolean
        If LeftExpression Is Nothing Then
            Return RightExpression.IsResultAggregable()
        ElseIf Not LeftExpression.IsResultAggregable Then
            Return False
        ElseIf Not RightExpression.IsResultAggregable Then
            Return False
        ElseIf Operation = "+" Or Operation = "-" Then
            Return True
        Else
            ' Or does not short-circuit, and the result is False only when both sides are
            ' measures, so measure*constant stays aggregable while measure*measure does not.
            Return Not LeftExpression.IsMeasure() Or Not RightExpression.IsMeasure()
        End If
    End Function

End Class
