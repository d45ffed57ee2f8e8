''' <summary>
''' Renders the source of an INSERT. Each constructor sets one source: an expression list, written
''' as " values(...)" with a leading space, or a union, written on a new line.
''' </summary>
Class InsertValues
    Inherits ScriptNode

    Private ExpressionList As ExpressionList

    Private Union As UnionStatement
    Public Sub New(ByVal eList As ExpressionList)
        ExpressionList = eList
    End Sub

    Public Sub New(ByVal union As UnionStatement)
        Me.Union = union
    End Sub

    Friend Overrides Function Code(ByVal config As Config) As SqlString
        If ExpressionList IsNot Nothing Then
            Return $" values({Me.ExpressionList.Code(config)})"
        End If
        Return vbNewLine + Me.Union.Code(config).TrimCrLf
    End Function
End Class
