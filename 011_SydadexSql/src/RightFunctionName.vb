' Returns the last N characters of a string. SqlCode and Evaluate each accept exactly two
' arguments and throw CronoException otherwise.
Imports System.ComponentModel

<Description("RIGHT")>
Friend Class RightFunctionName
    Inherits CronoFunctionName

    Public Sub New(name As String)
        MyBase.New(name)
    End Sub

    Public Overrides Function SqlCode(params As IEnumerable(Of String)) As String
        If params.Count <> 2 Then Throw New CronoException("La función RIGHT necesita dos parámetros.")
        Dim param1 As String = params.ElementAt(0)
        ' The count is converted from its SQL text with CInt, so it must be a plain integer
        ' literal. An expression such as a column name makes CInt throw.
        Dim param2 As Integer = CInt(params.ElementAt(1))
        ' substring is 1-based. For a 6-character string and a count of 2, the start is 6-2+1 = 5,
        ' which keeps the last two characters.
        Dim ret As String = $"substring({param1},len({param1})-{param2}+1,{param2})"
        Return ret
    End Function

    Friend Overrides Function Evaluate(values As IEnumerable(Of Expression), config As Config) As Object
        If values.Count <> 2 Then Throw New CronoException("La función RIGHT necesita dos parámetros.")
        Dim value1 As Object = values.ElementAt(0).Evaluate(config)
        Dim valor2 As Object = values.ElementAt(1).Evaluate(config)
        ' If either argument is Undefined, the result is Undefined. Otherwise the string is cut
        ' locally.
        If value1 Is Undefined.Value Or valor2 Is Undefined.Value Then Return Undefined.Value
        Return value1.ToString.Right(CInt(valor2))

    End Function
End Class
