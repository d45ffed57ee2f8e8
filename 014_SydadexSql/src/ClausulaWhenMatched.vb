' Builds the WHEN MATCHED branch of a MERGE statement: optional filters become an AND condition
' inside the header, followed by an UPDATE line whose SET list comes from the ClausulaSet built in
' the constructor.
Imports System.Text

Friend Class ClausulaWhenMatched

    Private ReadOnly ClausulaSet As ClausulaSet
    Property Filtros As IEnumerable(Of String) = New List(Of String)

    Sub New(ByVal setItems As IEnumerable(Of String))
        Me.ClausulaSet = New ClausulaSet(setItems)
    End Sub

    Public Overrides Function ToString() As String
        Dim sql As New StringBuilder
        If Filtros.Count = 0 Then
            sql.AppendLine("WHEN MATCHED THEN")
        Else
            Dim encajesAND = String.Join(vbCrLf & "AND ", Filtros)
            Dim indentacion As Integer = "WHEN MATCHED AND (".Count
            ' Continuation lines are indented by 18 spaces, the length of "WHEN MATCHED AND (", so
            ' they line up under the parenthesis. For example, filters {"a=1","b=2"} give "a=1",
            ' then "AND b=2" starting in column 19.
            Dim ct = String.Join(vbCrLf & New String(" "c, indentacion), encajesAND.Lines)
            sql.AppendLine(StringUtils.Format("WHEN MATCHED AND ({0}) THEN", ct))
        End If
        sql.Append("UPDATE".Tabulado)
        sql.Append(" " & ClausulaSet.ToString.Tabulado.TrimStart)
        Return sql.ToString
    End Function

End Class
