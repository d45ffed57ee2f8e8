' Builds an EngineContext whose variables are a parameter holder's keys and typed values, and
' pushes new parameter values into a holder.
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

Public Module ExtensionesDeParameterDependent
    <Extension> Public Function EngineContext(pd As IParameterDependent) As EngineContext
        Dim engine = New EngineContext
        For Each param In pd?.Parameters.EmptyIfNull
            engine.AddVariable(param.Key, param.TypedValue)
        Next
        Return engine
    End Function

    <Extension> Public Sub UpdateParameters(pd As IParameterDependent, parameters As IEnumerable(Of Parameter))
        pd.Parameters.CopyValuesFrom(parameters)
        ' Only the holder's own parameters whose Key appears in the incoming list are reported as
        ' updated; the others are left out.
        pd.OnParametersUpdated(pd.Parameters.Where(Function(param) parameters.Any(Function(p) p.Key = param.Key)))
    End Sub

End Module
