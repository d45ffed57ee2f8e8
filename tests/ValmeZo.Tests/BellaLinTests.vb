Imports ValmeZo
Imports Sydadex.Sql

''' <summary>
''' BellaLin's jobs that rest on ValmeZo: a user business item's formula is accepted only when the parameters it
''' uses are defined (PanelUserBusinessItemProperties.GuardarCambios).
''' </summary>
Public Class BellaLinTests

    <Fact>
    Public Sub UserBusinessItemFormulaNeedsItsParametersDefined()
        Dim expr = "s.amount > @limit".ToExpression
        Dim dashboard As New Dashboard()
        Assert.False(expr.CheckExpressionParameters(dashboard, Nothing))
        dashboard.Parameters = {New Parameter With {.Key = "@limit"}}
        Assert.True(expr.CheckExpressionParameters(dashboard, Nothing))
    End Sub

End Class
