''' <summary>
''' Maps a value to the 1-based position of the first matching candidate through a SQL CASE;
''' Evaluate always gives Undefined.
''' </summary>
<System.ComponentModel.Description("IndexOf")>
Friend Class IndexOfFunctionName
    Inherits CronoFunctionName

    Public Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub

    Public Overrides Function SqlCode(params As IEnumerable(Of String)) As String
        'IndexOf(expression,value1,value2...,valueN)
        VerifyAtLeastArgumentCount(2)

        Dim res As New Text.StringBuilder
        res.AppendLine($"CASE {params.First.EnUnaLinea}")
        params = params.Skip(1).ToList
        Dim cont = 1
        ' Each remaining parameter becomes WHEN value THEN n, with n counting from 1; since there
        ' is no ELSE, a value with no match yields NULL.
        Do Until params.IsEmpty
            res.AppendLine($"WHEN {params.First} THEN {cont}".Tabulado)
            params = params.Skip(1).ToList
            cont += 1
        Loop
        res.Append("END")

        Dim str = res.ToString
        ' Results of 120 characters or fewer are collapsed onto one line.
        If str.Length <= 120 Then str = str.EnUnaLinea
        Return str
    End Function

    Friend Overrides Function Evaluate(args As IEnumerable(Of Expression), config As Config) As Object
        Return Undefined.Value

    End Function


End Class
