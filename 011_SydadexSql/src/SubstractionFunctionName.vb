' Subtracts the second and later arguments from the first, both in SQL and locally. Nulls count as
' zero unless every operand is null.
Imports System.ComponentModel

<Description("SUBSTRACTION")>
Friend Class SubstractionFunctionName
    Inherits CronoFunctionName

    Public Sub New(name As String)
        MyBase.New(name)
    End Sub

    Public Overrides Function SqlCode(params As IEnumerable(Of String)) As String
        ' No arguments give NULL and one argument gives itself, so only two or more build the
        ' CASE.
        If params.Count = 0 Then Return "NULL"
        If params.Count = 1 Then Return params.Single
        Return Substraction(params)
    End Function

    ''' <summary>
    ''' This overload lets callers pass operands inline, as PctVariance does with {y, x}.
    ''' </summary>
    Public Shared Function Substraction(ParamArray params As String()) As String
        Return Substraction(CType(params, IEnumerable(Of String)))
    End Function

    ''' <summary>
    ''' The result is NULL only when every operand is NULL. Otherwise nulls count as 0, so a, NULL,
    ''' 3 with a = 10 gives 10-0-3 = 7.
    ''' </summary>
    Public Shared Function Substraction(params As IEnumerable(Of String)) As String
        Dim distinctos As List(Of String) = params.Select(Function(p) $"{p} IS NOT NULL").ToList
        Dim coalesce As List(Of String) = params.Select(Function(p) $"coalesce({p},0)").ToList
        Dim ret As String
        ret = $"CASE WHEN { String.Join(" OR ", distinctos)} THEN {String.Join("-", coalesce)} END".EnUnaLinea
        Return ret
    End Function

    ''' <summary>
    ''' Locally, the first value is taken as is, later DBNull operands are skipped, and any later
    ''' Undefined returns Undefined immediately.
    ''' </summary>
    Friend Overrides Function Evaluate(args As IEnumerable(Of Expression), config As Config) As Object
        Dim values = args.Select(Function(v) v.Evaluate(config)).ToList
        Dim rdo As Object = values.FirstOrDefault
        For Each valor In values.Skip(1)
            If valor Is Undefined.Value Then Return Undefined.Value
            If valor IsNot DBNull.Value Then
                rdo = Maths.Substraction(rdo, valor)
            End If
        Next
        Return rdo
    End Function
End Class
