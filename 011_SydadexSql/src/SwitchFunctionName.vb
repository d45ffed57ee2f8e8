' Generates a simple SQL CASE from a subject, then WHEN/THEN pairs, then an optional trailing ELSE
' value. Local evaluation does not compute it and returns Undefined.Value.
Imports System.ComponentModel
Imports System.Text


<Description("SWITCH")>
Friend Class SwitchFunctionName
    Inherits CronoFunctionName

    Public Sub New(name As String)
        MyBase.New(name)
    End Sub
    Public Overrides Function SqlCode(params As IEnumerable(Of String)) As String
        If params.Count < 3 Then Throw New CronoException("La función SWITCH requiere al menos 3 argumentos.")
        Dim ret As New StringBuilder
        ret.AppendLine($"CASE {params.First.EnUnaLinea}")
        ' Arguments after the subject are taken two at a time, and one left over becomes ELSE. So
        ' x, 1, 'a', 2, 'b', 'c' gives CASE x WHEN 1 THEN 'a' WHEN 2 THEN 'b' ELSE 'c' END.
        params = params.Skip(1).ToList
        While params.Count > 1
            Dim condicion As String = params.ElementAt(0)
            Dim valor As String = params.ElementAt(1)
            ret.AppendLine($"WHEN {condicion} THEN {valor}".Tabulado)
            params = params.Skip(2).ToList
        End While
        If params.Count = 1 Then ret.AppendLine($"ELSE {params.Single}".Tabulado)
        ret.Append("END")
        Dim txt As String = ret.ToString
        ' Results of up to 120 characters are collapsed to one line. Longer ones keep one clause
        ' per line.
        If txt.Length <= 120 Then txt = txt.EnUnaLinea
        Return txt
    End Function

    Friend Overrides Function Evaluate(args As IEnumerable(Of Expression), config As Config) As Object
        Return Undefined.Value

    End Function
End Class
