''' <summary>
''' Emits the bare BREAK keyword whatever the config holds.
''' </summary>
Class BreakStm
    Inherits DMLStm
    Sub New()
        MyBase.New(InstructionType.Break)
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        Return "BREAK"
    End Function

End Class
