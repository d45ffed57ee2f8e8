''' <summary>
''' IF, WHILE and BREAK statement nodes. IfStatement keeps its condition and branches behind the
''' IIfStatement interface and casts them back to ScriptNode to render them. Without an ELSE branch
''' it renders on one line; with one, it uses an indented block. WhileStm indents its body under the
''' loop condition and wraps it in BEGIN/END only when config.IsSql. BreakStm always renders a fixed
''' keyword.
''' </summary>
Friend Interface IIfStatement


  Property Condition As IExpression

  Property Statement As IInstruccion

  Property ElseStatement As IInstruccion

End Interface

Friend Class IfStatement
  Inherits DMLStm
  Implements IIfStatement

  Public Property Condition As IExpression Implements IIfStatement.Condition

  Public Property Statement As IInstruccion Implements IIfStatement.Statement

  Public Property ElseStatement As IInstruccion Implements IIfStatement.ElseStatement

  Public Sub New(search As Expression, action As ScriptNode)
    MyClass.New(search, action, Nothing)
  End Sub


  Public Sub New(search As Expression, action As ScriptNode, actionElse As ScriptNode)
    MyBase.New(InstructionType.If)
    Me.Condition = search
    ' Going through CObj makes these runtime casts, so an action that does not implement
    ' IInstruccion throws here. A Nothing else branch stays Nothing, which selects the single-line
    ' form in SqlCode.
    Me.Statement = CType(CObj(action), IInstruccion)
    Me.ElseStatement = CType(CObj(actionElse), IInstruccion)
  End Sub

  Friend Overrides Function SqlCode(config As Config) As SqlString
    Dim conditionCode = DirectCast(Me.Condition, ScriptNode).Code(config)
    ' Leading semicolons are stripped from the branch code. If Code returns Nothing, the ?. chain
    ' makes stm Nothing as well.
    Dim stm = DirectCast(Me.Statement, ScriptNode).Code(config)?.SQL.TrimStart(";"c)

    If Me.ElseStatement IsNot Nothing Then
      Dim elseStm = DirectCast(Me.ElseStatement, ScriptNode).Code(config)?.SQL.TrimStart(";"c)
      Dim builder As New System.Text.StringBuilder


      ' With an ELSE branch, each branch goes on its own indented line under IF and ELSE. A
      ' semicolon may not end the first branch: ELSE must follow its statement. In RenreVo a select
      ' without FROM keeps the ';' that its rule reads with it.
      builder.AppendLine($"IF {conditionCode}".EnUnaLinea)
      ' Only for a UnionStatement outside SQL mode does the trailing ';' survive, because just the
      ' line breaks are trimmed. Every other first branch also loses trailing semicolons.
      builder.AppendLine(If(TypeOf Me.Statement Is UnionStatement AndAlso Not config.IsSql, stm.TrimCrLf, stm.TrimCrLf.TrimEnd(";"c)).Tabulado)
      builder.AppendLine("ELSE")
      builder.AppendLine(elseStm.Tabulado)
      Return builder.ToString

    Else
      ' The statement text follows the condition after a single space on the same line.
      Return $"IF {conditionCode} {stm}"
    End If
  End Function

End Class

Friend Class WhileStm
  Inherits DMLStm

  Dim Predicate As Expression
  Dim Action As ScriptNode

  Public Sub New(predicateExpression As Expression, actionNode As ScriptNode)
    MyBase.New(InstructionType.While)
    Me.Predicate = predicateExpression
    Me.Action = actionNode
  End Sub

  Friend Overrides Function Code(config As Config) As SqlString
    Dim builder As New System.Text.StringBuilder


    ' SQL mode needs BEGIN/END around the body; the other mode relies on indentation alone.
    If config.IsSql Then
      builder.AppendLine($"WHILE {Me.Predicate.Code(config).EnUnaLinea} BEGIN")
      builder.AppendLine(Me.Action.Code(config).Tabulado)
      builder.AppendLine("END")
    Else
      builder.AppendLine($"WHILE {Me.Predicate.Code(config).EnUnaLinea}")
      builder.AppendLine(Me.Action.Code(config).Tabulado)
    End If

    Return builder.ToString
  End Function

End Class

Friend Class BreakStm
  Inherits DMLStm

  Public Sub New()
    MyBase.New(InstructionType.Break)
  End Sub

  Friend Overrides Function Code(config As Sql.Config) As SqlString
    Return "BREAK"
  End Function

End Class
