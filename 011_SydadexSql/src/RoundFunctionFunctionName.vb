' Rounds the first argument to the number of decimals given by the second during local evaluation.
' SQL generation is inherited from the base class.
Imports System.ComponentModel

<Description("ROUND")>
Friend Class RoundFunctionFunctionName
    Inherits CronoFunctionName
    Implements IAnsiFunctionName

    Public Sub New(name As String)
        MyBase.New(name)
    End Sub

    Friend Overrides Function Evaluate(values As IEnumerable(Of Expression), config As Config) As Object
        If values.Count <> 2 Then Throw New CronoException("La función ROUND necesita dos parámetros.")
        ' CDbl and CInt convert the evaluated values, so a non-numeric argument throws.
        Dim num As Double = CDbl(values.ElementAt(0).Evaluate(config))
        Dim decimales As Integer = CInt(values.ElementAt(1).Evaluate(config))
        Return num.Round(decimales)
    End Function
End Class
