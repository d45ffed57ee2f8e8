''' <summary>
''' Wraps a string value's rendered code in EXECUTE(...), so that its text runs as a dynamic
''' statement.
''' </summary>
Friend Class ExecuteDynamicStm
    Inherits DMLStm

    Private Literal As StringValue

    Sub New(literal As StringValue)
        MyBase.New(InstructionType.ExecuteDynamic)
        Me.Literal = literal
    End Sub

    Friend Overrides Function SqlCode(config As Config) As SqlString
        Return String.Format("EXECUTE({0})", Me.Literal.Code(config))
    End Function

End Class
