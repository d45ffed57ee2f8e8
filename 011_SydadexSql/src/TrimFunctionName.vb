' Removes leading and trailing whitespace from exactly one argument, both in SQL and locally.
Imports System.ComponentModel

<Description("TRIM")>
Friend Class TrimFunctionName
    Inherits CronoFunctionName

    Public Sub New(name As String)
        MyBase.New(name)
    End Sub

    Public Overrides Function SqlCode(params As IEnumerable(Of String)) As String
        If params.Count <> 1 Then Throw New CronoException("La función TRIM necesita un parámetros.")
        Dim param1 As String = params.ElementAt(0)
        ' SQL trims both ends by nesting rtrim inside ltrim.
        Dim ret As String = $"ltrim(rtrim({param1}))"
        Return ret
    End Function

    Friend Overrides Function Evaluate(values As IEnumerable(Of Expression), config As Config) As Object
        If values.Count <> 1 Then Throw New CronoException("La función TRIM necesita un parámetros.")
        Dim value As Object = values.ElementAt(0).Evaluate(config)
        If value Is Undefined.Value Then Return Undefined.Value
        ' Undefined passes through, and any other value is converted with ToString before both
        ' ends are trimmed.
        Return value.ToString.TrimEnd.TrimStart
    End Function
End Class
