' Provides an addition function both as SQL text and as in-memory evaluation, and null operands
' drop out of the sum.
Imports System.Collections.Generic
Imports System.Data

<Description("ADDITION")>
Friend Class AdditionFunctionName
    Inherits CronoFunctionName
    Public Sub New(name As String)
        MyBase.New(name)
    End Sub

    Public Overrides Function SqlCode(params As IEnumerable(Of String)) As String

        If params.Count = 0 Then Return "NULL"
        If params.Count = 1 Then Return params.Single

        ' For operands a and b this builds CASE WHEN a IS NOT NULL OR b IS NOT NULL THEN
        ' coalesce(a,0)+coalesce(b,0) END, so the sum is NULL only when every operand is NULL.
        Dim isnotnull = params.Select(Function(p) $"{p} IS NOT NULL").ToList
        Dim notnull = params.Select(Function(p) $"coalesce({p},0)").ToList

        Return String.Format("CASE WHEN {0} THEN {1} END", String.Join(" OR ", isnotnull), String.Join("+", notnull)).EnUnaLinea
    End Function

    Friend Overrides Function Evaluate(args As IEnumerable(Of Expression), config As Config) As Object
        Dim parameters = args.Select(Function(v) v.Evaluate(config)).ToList

        ' The first value seeds the result without any check; later DBNull values are skipped, and
        ' a later Undefined value makes the whole result Undefined.
        Dim result As Object = parameters.FirstOrDefault
        For Each n As Object In parameters.Skip(1)
            If n Is Undefined.Value Then
                Return Undefined.Value
            ElseIf n Is DBNull.Value Then
            Else
                result = Maths.Addition(result, n)
            End If
        Next
        Return result
    End Function

End Class
