' Renders an UPDATE statement. It writes an optional WITH list, then UPDATE table SET with the
' assignments indented, one per line and joined by commas, then an optional indented WHERE block,
' and ends with a semicolon.
Imports System.Text

Friend Class UpdateStatement
    Inherits DMLStm

    Public Property WithStm As WithList
    Private ReadOnly Table As TableName
    Private ReadOnly Columns As ColumnAsignmentList
    Private ReadOnly WhereClause As WhereClause

    Public Sub New(table As TableName, columns As ColumnAsignmentList, where As WhereClause)
        MyBase.New(InstructionType.Update, table)
        Me.Table = table
        Me.Columns = columns
        WhereClause = where
    End Sub

    Friend Overrides Function SqlCode(config As Config) As SqlString
        Dim sb As New StringBuilder

        ' WithStm must be set before rendering, because Nodes is read without a null check. An
        ' empty list adds nothing.
        If WithStm.Nodes.Count <> 0 Then
            sb.AppendLine(WithStm.Code(config).TrimCrLf)
        End If

        sb.AppendLine($"UPDATE {Me.Table.Code(config)} SET")
        sb.AppendLine(Columns.CodeNodes(config, "," & vbCrLf).Tabulado.TrimCrLf)

        If WhereClause IsNot Nothing Then
            sb.AppendLine("WHERE")
            sb.AppendLine(WhereClause.PredicateList.Code(config).Tabulado)
        End If

        Return sb.ToString.TrimCrLf + ";"
    End Function
End Class
