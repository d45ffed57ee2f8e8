Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

Public Module ExtensionesDeExpressionParameters

    ''' <summary>
    ''' True when every variable the expression uses is a parameter of the dashboard or of its catalog;
    ''' else tells the user which are not defined and returns False.
    ''' </summary>
    <Extension> Public Function CheckExpressionParameters(expr As IExpression, dashboard As Dashboard, catalog As ICommonCatalog) As Boolean
        If expr Is Nothing Then Return True
        Dim parameters = If(dashboard?.Parameters, New Parameter() {}).Concat(If(catalog?.Parameters, New Parameter() {}))
        Dim undefined = expr.SqlVariables.Where(Function(v) Not parameters.Any(Function(p) p.ParamKey.EsEquivalente(v.TrimStart("@"c)))).ToList
        If undefined.Count = 0 Then Return True
        UserInteraction.Box(Language.Literals.InTheDefinitionOfBusinessItemParameterBetweenQuotesParameterNotDefinedParametersAreBeingUsed, String.Join(", ", undefined))
        Return False
    End Function

End Module
