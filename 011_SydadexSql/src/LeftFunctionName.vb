''' <summary>
''' LEFT(s,n) in two forms: SQL output becomes substring(s,1,n), and in-memory evaluation returns
''' the first n characters of the text of s.
''' </summary>
<System.ComponentModel.Description("LEFT")>
Friend Class LeftFunctionName
    Inherits CronoFunctionName

    Public Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub

    Public Overrides Function SqlCode(params As IEnumerable(Of String)) As String
        ' Counts params directly, so both paths require exactly two.
        If params.Count <> 2 Then Throw New CronoException("La función LEFT necesita dos parámetros.")
        Dim Linea = params.ElementAt(0)
        Dim longitud = params.ElementAt(1)
        Return $"substring({Linea},1,{longitud})"
    End Function

    Friend Overrides Function Evaluate(values As IEnumerable(Of Expression), config As Config) As Object
        If values.Count <> 2 Then Throw New CronoException("La función LEFT necesita dos parámetros.")
        Dim Linea = values.ElementAt(0).Evaluate(config)
        Dim longitud = values.ElementAt(1).Evaluate(config)
        ' Or evaluates both tests; if either argument is Undefined, the result stays Undefined
        ' instead of being converted.
        If Linea Is Undefined.Value Or longitud Is Undefined.Value Then Return Undefined.Value
        Return Linea.ToString.Left(CInt(longitud))

    End Function

End Class
