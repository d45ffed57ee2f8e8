''' <summary>
''' Renders an IF statement whose condition, branch and optional else branch are cast to ScriptNode,
''' so each must be one or the cast throws. Leading semicolons are trimmed from the branch code.
''' With an else branch the output spans lines: the condition flattened after IF, then each branch
''' indented under IF and ELSE. Without one, condition and statement share a single line.
''' </summary>
Class IfStatement
    Inherits DMLStm
    Implements IIfStatement
    Property Condition As IExpression Implements IIfStatement.Condition
    Property Statement As IStatement Implements IIfStatement.Statement
    Property ElseStatement As IStatement Implements IIfStatement.ElseStatement

    Sub New(Search As Expression, action As ScriptNode)
        Me.New(Search, action, Nothing)
    End Sub

    Sub New(Search As Expression, action As ScriptNode, actionElse As ScriptNode)
        MyBase.New(InstructionType.If)
        Condition = Search
        Statement = action
        ElseStatement = actionElse
    End Sub

    Friend Overrides Function SqlCode(config As Config) As SqlString
        Dim vCondition = CType(Condition, ScriptNode).Code(config)
        Dim vStatement = CType(Statement, ScriptNode).Code(config)?.SQL.TrimStart(";"c)

        If ElseStatement IsNot Nothing Then
            Dim vStatementElse = CType(ElseStatement, ScriptNode).Code(config)?.SQL.TrimStart(";"c)
            Dim Sql As New Text.StringBuilder()
            Sql.AppendLine($"IF {vCondition}".EnUnaLinea)
            Sql.AppendLine(vStatement.Tabulado)
            Sql.AppendLine("ELSE")
            Sql.AppendLine(vStatementElse.Tabulado)

            Return Sql.ToString
        Else
            Return $"IF {vCondition} {vStatement}"
        End If
    End Function

End Class
