' Helpers that turn SQL variable lists into other shapes: URL query strings, a name-to-value
' dictionary, or variables whose expressions have already been evaluated.
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

Public Module ExtensionesDeVariableAssigment

    <Extension()>
    Public Function UrlEncoded(v As ISqlVariable) As String
        ' The value comes from CronoDeserialize of the expression's RenreVo, turned into text. The
        ' name is passed through Desencorcheta before encoding.
        Dim value As String = v.Expression.RenreVo.CronoDeserialize(Of Object).ToString()
        Return $"{v.Name.Desencorcheta.UrlQueryParameterEncode}={value.UrlQueryParameterEncode}"
    End Function

    <Extension()>
    Public Function UrlEncoded(lista As IEnumerable(Of ISqlVariable)) As String
        Return String.Join("&", lista.Select(Function(v) v.UrlEncoded))
    End Function

    <Extension()>
    Public Function ToDictionary(params As IEnumerable(Of ISqlVariable), engine As EngineContext) As Dictionary(Of String, Object)
        Dim result As New Dictionary(Of String, Object)
        If params IsNot Nothing Then
            For Each param In params
                ' A name that is repeated makes Add throw. A null list gives an empty dictionary.
                result.Add(param.Name, param.Expression.Evaluate(engine))
            Next
        End If
        Return result
    End Function

    <Extension()>
    Public Iterator Function Simplify(params As IEnumerable(Of ISqlVariable), engine As EngineContext) As IEnumerable(Of SqlVariable)
        For Each param In params.EmptyIfNull
            Dim exp As New SqlVariable With {.Name = param.Name, .Expression = param.Expression.Evaluate(engine).CronoSerialize.ToExpression(Nothing)}
            Yield exp
        Next
    End Function

End Module
