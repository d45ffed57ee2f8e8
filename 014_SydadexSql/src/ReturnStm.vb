''' <summary>
''' Renders a RETURN statement, appending the expression's code when one is given and otherwise
''' emitting a bare RETURN.
''' </summary>
Friend Class ReturnStm
    Inherits SqlStm

    Private ReadOnly Expression As Expression

    Public Sub New(expression As Expression)
        MyBase.New(InstructionType.Return)
        Me.Expression = expression
    End Sub

    Friend Overrides Function SqlCode(config As Config) As SqlString
        If Expression Is Nothing Then Return "RETURN"
        Return "RETURN " & Expression.Code(config)
    End Function

End Class
