''' <summary>
''' Renders a WHILE loop: the predicate is flattened onto one line and the action indented below it.
''' When config.IsSql holds, BEGIN and END wrap the body; otherwise only the indented action
''' follows.
''' </summary>
Class WhileStm
    Inherits DMLStm
    Private Predicate As Expression
    Private Action As ScriptNode
    Sub New(predicate As Expression, action As ScriptNode)
        MyBase.New(InstructionType.While)
        Me.Predicate = predicate
        Me.Action = action
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        Dim Sql As New Text.StringBuilder
        If config.IsSql Then
            Sql.AppendLine($"WHILE {Predicate.Code(config).EnUnaLinea} BEGIN")
            Sql.AppendLine(Action.Code(config).Tabulado)
            Sql.AppendLine("END")
        Else
            Sql.AppendLine($"WHILE {Predicate.Code(config).EnUnaLinea}")
            Sql.AppendLine(Action.Code(config).Tabulado)
        End If
        Return Sql.ToString
    End Function
End Class
