''' <summary>
''' Represents a binary arithmetic node. Its code is the left code, the operator and the right code
''' joined with no spaces, or the right code alone when the left side yields Nothing. The
''' constructor rejects a missing operand, and evaluation delegates to
''' ExpressionOperation.EvaluateOperation. IsResultAggregable requires both sides to be aggregable.
''' After + or - that is enough, and after any other operator at most one side may be a measure.
''' </summary>
Friend Class ExpressionMult
    Inherits Expression

    Friend LeftExpression As Expression
    Friend Operation As String
    Friend RightExpression As Expression


    Public Overrides Function ExpressionCode(config As Config) As String
        Dim codeRight = RightExpression.Code(config)
        Dim codeLeft = LeftExpression?.Code(config)
        If codeLeft IsNot Nothing Then
            Return codeLeft & Operation & codeRight
        Else
            Return CStr(codeRight)
        End If
    End Function

    Sub New(Left As Expression, Op As String, Right As Expression)
        If Left Is Nothing Then Throw New ArgumentNullException("Left")
        If Right Is Nothing Then Throw New ArgumentNullException("Right")

        LeftExpression = Left
        Operation = Op
        RightExpression = Right
    End Sub

    Friend Overrides Function Evaluate(config As Config)
        Return ExpressionOperation.EvaluateOperation(LeftExpression, Operation, RightExpression, config)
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
            Return Not LeftExpression.IsMeasure() Or Not RightExpression.IsMeasure()

        End If
    End Function


End Class
