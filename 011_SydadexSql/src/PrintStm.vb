''' <summary>
''' PRINT statement wrapping one expression. SqlCode renders "PRINT", then the expression's code,
''' then a semicolon, casting the expression to ScriptNode to get that code. As an IExpression, it
''' hands RenreVo on to the wrapped expression, so both return the same value. The constructor takes
''' an Expression, so the cast to ScriptNode depends on Expression deriving from ScriptNode.
''' </summary>
Friend Class PrintStm
    Inherits SqlStm
    Implements IExpression
    Private ReadOnly Expression As IExpression
    Private _CatalogPrint As ICatalog

    Public Sub New(expr As Expression)
        MyBase.New(InstructionType.Print)
        Me.Expression = expr
    End Sub

    Friend Overrides Function SqlCode(config As Config) As SqlString
        Return $"PRINT {CType(Me.Expression, ScriptNode).Code(config)};"
    End Function

    Private Property Catalog As ICatalog
        Get
            Return _CatalogPrint
        End Get
        Set(value As ICatalog)
            _CatalogPrint = value
        End Set
    End Property

    Public Function RenreVo() As String Implements IExpression.RenreVo
        Return Me.Expression.RenreVo
    End Function
End Class
