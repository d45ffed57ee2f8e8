' MAXIMUM and MINIMUM pick the largest or smallest non-null argument, either as a SQL CASE or by
' evaluation. The subclass only swaps Sign and Aggregate, so the CASE building and the null
' handling are shared.
Imports System.ComponentModel
Imports System.Text

<ComponentModel.Description("MAXIMUM")>
Friend Class MaximumFunctionName : Inherits CronoFunctionName

    Public Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub

    Public Overrides Function SqlCode(params As IEnumerable(Of String)) As String
        ' case 
        ' when [MINUTESEXECUTED.PROPOSED] is not null AND [MINUTESEXECUTED.PROPOSED]>=[MINUTESEXECUTED.MARGIN] THEN [MINUTESEXECUTED.PROPOSED]
        ' else [MINUTESEXECUTED.MARGIN]
        ' end

        If params.Count = 1 Then Return params.Single

        If params.Count = 0 Then Return "NULL"

        Dim res As New StringBuilder
        res.AppendLine("CASE")
        Dim cont = 1
        ' For a,b,c this gives WHEN a IS NOT NULL AND (b IS NULL OR a>=b) AND (c IS NULL OR a>=c)
        ' THEN a, then WHEN b IS NOT NULL AND (c IS NULL OR b>=c) THEN b, ELSE c; each item is
        ' compared only with later ones because earlier ones have already failed their own WHEN.
        For Each item In params.Take(params.Count - 1)
            Dim current = item
            Dim others = params.Skip(cont).Select(Function(otro) $"({otro} IS NULL OR {current}{Me.Sign}{otro})")
            res.AppendLine($"WHEN {item} IS NOT NULL AND {others.JoinAND} THEN {current}".Tabulado)
            cont += 1
        Next
        res.AppendLine($"ELSE {params.Last}".Tabulado)
        res.Append("END")
        Return res.ToString
    End Function

    Public Overridable Function Sign() As String
        Return ">="
    End Function

    Public Overridable Function Aggregate(num1 As Object, num2 As Object) As Object
        Return Maths.Max(num1, num2)
    End Function

    Friend Overrides Function Evaluate(args As IEnumerable(Of Expression), config As Config) As Object
        ' An Undefined argument makes the whole result Undefined, DBNull values are skipped, and
        ' with no arguments the result is Nothing.
        Dim MaxActual = args.FirstOrDefault?.Evaluate(config)
        For Each arg In args
            Dim val = arg.Evaluate(config)
            If val Is Undefined.Value Then Return Undefined.Value
            If val Is DBNull.Value Then Continue For
            ' The first value is also visited by the loop, and aggregating it with itself leaves
            ' it unchanged.
            MaxActual = Me.Aggregate(MaxActual, val)
        Next
        Return MaxActual

    End Function

End Class

<ComponentModel.Description("MINIMUM")>
Friend Class MinimumFunctionName : Inherits MaximumFunctionName

    Public Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub

    Public Overrides Function Aggregate(num1 As Object, num2 As Object) As Object
        Return Maths.Min(num1, num2)
    End Function

    Public Overrides Function Sign() As String
        Return "<="
    End Function


End Class
