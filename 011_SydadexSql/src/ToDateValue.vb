''' <summary>
''' Wraps an expression in a to-date conversion. SQL mode emits only the inner expression; otherwise
''' the enum value's name, in upper case, is printed as a function call around it.
''' </summary>
Friend Class ToDateValue
    Inherits br
    Private Expression As Expression
    Friend ToDateFunction As ToDateFunctions

    Sub New(tipo As ToDateFunctions, expression As Expression)
        Me.ToDateFunction = tipo
        Me.Expression = expression
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        If config.IsSql Then
            Return Me.Expression.Code(config)
        Else
            Return $"{Me.ToDateFunction.ToString.ToUpperInvariant}({Me.Expression.Code(config)})"
        End If


    End Function

    Friend Overrides Function Subexpresiones() As IEnumerable(Of Expression)
        Return {Me.Expression}
    End Function

End Class
