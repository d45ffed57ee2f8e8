' Inlines a value computed at generation time. FunctionCode evaluates the single argument against
' the config dictionary and serializes the result as a literal. SqlCode and Evaluate pass the
' single argument through.
Imports System.ComponentModel

<Description("VALUEOF")>
Friend Class ValueOfFunctionName
    Inherits CronoFunctionName
    Public Sub New(name As String)
        MyBase.New(name)
    End Sub

    Public Overrides Function FunctionCode(functionValue As FunctionValue, config As Config) As SqlString
        ' Single throws unless there is exactly one argument.
        Dim value = functionValue.FunctionArguments.Expressions.Single.Evaluate(config.Dictionary, Nothing, Nothing)
        Return CronoConvert.CronoSerialize(value)
    End Function

    Public Overrides Function SqlCode(params As IEnumerable(Of String)) As String
        Return params.Single
    End Function

    Friend Overrides Function Evaluate(arg As IEnumerable(Of Expression), config As Config) As Object
        Return arg.Single.Evaluate(config)
    End Function
End Class
