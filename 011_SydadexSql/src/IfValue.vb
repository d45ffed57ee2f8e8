''' <summary>
''' Models a conditional with a predicate, an optional then-part and an optional else-part. In
''' non-SQL mode it prints as an if(...) call, and in SQL mode as a CASE expression built from a
''' one-item WHEN list made in the constructor. Evaluate mirrors the SQL meaning, returning DBNull
''' when no branch applies.
''' </summary>
Class IfValue
    Inherits ExpressionValue

    Friend WhenList As CaseWhenList
    Friend IfPredicate As PredicateList
    Friend Expression1 As Expression
    Friend Expression2 As Expression

    Public Sub New(ByVal predicate As PredicateList, ByVal expr1 As Expression, ByVal expr2 As Expression)
        IfPredicate = predicate
        Expression1 = expr1
        Expression2 = expr2
        ' The WHEN list pairs the predicate with the then-part, and only SQL output reads it.
        WhenList = New CaseWhenList(New CaseItem(predicate, Expression1))
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        If Not config.IsSql Then
            ' The argument count follows which parts are present: if(p), if(p,a) or if(p,a,b).
            If Expression2 Is Nothing And Expression1 Is Nothing Then
                Return $"if({IfPredicate.Code(config)})"
            ElseIf Expression2 Is Nothing Then
                Return $"if({IfPredicate.Code(config)},{Expression1.Code(config)})"
            Else
                Return $"if({IfPredicate.Code(config)},{Expression1.Code(config)},{Expression2.Code(config)})"
            End If
        Else
            If Expression1 Is Nothing Then
                ' With no then-part the predicate becomes a bit 1/0 (a boolean where the dialect has one).
                ' This matches Evaluate returning the predicate's own value.
                If config.Dialect.HasBooleanType Then Return $"(CASE WHEN {IfPredicate.Code(config)} THEN TRUE ELSE FALSE END)"
                Return $"CAST(CASE WHEN {IfPredicate.Code(config)} THEN 1 ELSE 0 END as bit)"
            Else
                Dim sb = New Text.StringBuilder()
                sb.AppendLine("CASE")
                ' The WHEN lines are indented twice so they sit inside CASE, and ELSE gets its own
                ' fixed indent.
                sb.AppendLine(WhenList.Code(config).Tabulado.Tabulado)
                If Expression2 IsNot Nothing Then
                    sb.AppendLine("    ELSE " & Expression2.Code(config))
                End If
                sb.Append("END")
                Dim final = sb.ToString()
                ' Output of 120 characters or fewer is collapsed to one line by trimming each line
                ' and joining with spaces. For example, "CASE WHEN x = 1 THEN 'a' ELSE 'b' END".
                If final.Length <= 120 Then
                    Return String.Join(" ", final.Lineas.Select(Function(s) s.TrimStart))
                Else
                    Return final
                End If
            End If
        End If

    End Function

    Friend Overrides Function Subexpresiones() As IEnumerable(Of Expression)
        Dim l As New List(Of Expression)
        ' The WHEN list's subexpressions come first, then the predicate and the parts themselves.
        If WhenList IsNot Nothing Then l.AddRange(WhenList.Subexpresiones())
        If IfPredicate IsNot Nothing Then l.Add(IfPredicate)
        If Expression1 IsNot Nothing Then l.Add(Expression1)
        If Expression2 IsNot Nothing Then l.Add(Expression2)
        Return l
    End Function

    Friend Overrides Function Evaluate(config As Config) As Object
        Dim ef = IfPredicate.Evaluate(config)
        ' An undefined predicate makes the whole result undefined before either branch is looked
        ' at.
        If ef Is Undefined.Value Then
            Return Undefined.Value
        ElseIf Expression1 Is Nothing Then
            Return ef
        ElseIf CronoConvert.ToBoolean(ef) Then
            Return Expression1.Evaluate(config)
        ElseIf Expression2 IsNot Nothing Then
            Return Expression2.Evaluate(config)
        End If
        ' A false predicate with no else-part gives DBNull, matching a SQL CASE without ELSE.
        Return DBNull.Value
    End Function
End Class
