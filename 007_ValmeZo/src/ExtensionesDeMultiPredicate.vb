' Builds a short text label for a filter predicate. The label is the name of a single business
' item, the value of a single equality, or the single item of an In list. Any other case,
' including multi-predicates, gets a generic "filtered" literal. ValorToString formats each
' expression kind for display.
Imports System.Runtime.CompilerServices

Public Module ExtensionesDeMultiPredicate

    <Extension()> _
    Public Function NormalizarPorElPrimerFiltro(predicado As MultiPredicateBase) As String
        ' Multi-predicates skip every specific case and go straight to the generic label.
        If predicado.IsMultiPredicate Then GoTo filtros
        If predicado.Predicados.Count = 1 AndAlso predicado.Predicados.Single.IsBusinessItem Then
            Return predicado.Predicados.Single.BusinessItem.Name
        End If
        If predicado.PredicateOperator = OperatorType.Equal AndAlso predicado.RightOperand IsNot Nothing Then
            Return ValorToString(predicado.RightOperand)
        End If
        If predicado.PredicateOperator = OperatorType.In AndAlso predicado.ExpressionListItems.Count = 1 Then
            Return ValorToString(predicado.ExpressionListItems.Single)
        End If
filtros:
        Return Language.Literals.FilteredBetweenParentheses
    End Function

    <Extension()> _
    Public Function ValorToString(exp As IExpression) As String
        Return ValorToString(exp, "{0}")
    End Function

    <Extension()> _
    Public Function ValorToString(exp As IExpression, format As String) As String
        ' Null gives "NULL" and select-all gives a localized "all" literal before any value is
        ' read.
        If exp.IsNull Then Return "NULL"
        If exp.IsSelectAll Then Return Language.Literals.AllBetweenParentheses
        If exp.IsConstant Or exp.IsDateConstant Then
            Dim value As Object = exp.GetExpressionValue()
            ' Booleans become the localized Yes or the literal "No" before format is applied, so
            ' True with "{0}" gives the Yes literal.
            If TypeOf value Is Boolean Then value = If(CBool(value), Language.Literals.Yes, "No")
            Return String.Format(format, value)
        End If
        If exp.IsUsingSqlVariables Then Return exp.RenreVo
        If exp.IsBusinessItem Then Return exp.RenreVoWithoutGuids
        ' Expressions of any other kind give an empty string.
        Return String.Empty
    End Function

End Module
