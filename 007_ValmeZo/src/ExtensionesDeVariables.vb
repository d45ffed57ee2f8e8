' Small helpers for looking up SQL variables by name and for merging replacement lists by key.
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

Public Module ExtensionesDeVariables
    <Extension()>
    Public Function ParamKey(param As ISqlVariable) As String
        ' Removes every leading "@", so "@@x" gives "x".
        Return param.Name.TrimStart("@"c)
    End Function
    <Extension()>
    Public Function GetExpressionByName(vars As IEnumerable(Of ISqlVariable), key As String) As IExpression
        ' Returns Nothing when no name matches. SingleOrDefault throws if more than one name
        ' matches.
        Return vars.Where(Function(var) var.Name.EsEquivalente(key)).SingleOrDefault?.Expression
    End Function

    <Extension()>
    Public Iterator Function Combine(principales As IEnumerable(Of IReplacement), secundarias As IEnumerable(Of IReplacement)) As IEnumerable(Of IReplacement)
        Dim added As New StringList
        For Each lista As IEnumerable(Of IReplacement) In {principales, secundarias}
            If lista Is Nothing Then Continue For
            For Each item In lista.SkipNulls
                If added.Contains(item.Key) Then Continue For
                added.Add(item.Key)
                Yield item
            Next
        Next
    End Function

End Module
