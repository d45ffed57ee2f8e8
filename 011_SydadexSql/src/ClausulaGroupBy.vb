''' <summary>
''' Renders the GROUP BY clause from the inherited lista. It first drops case-insensitive
''' duplicates, keeping the first spelling and order. One single-line field goes on the GROUP BY
''' line, several are comma-separated on indented lines, and an empty list gives an empty string.
''' </summary>
Friend Class ClausulaGroupBy
    Inherits Clausula

    Public Sub New(items As IEnumerable(Of String))
        MyBase.New(items)
    End Sub
    Private Function CamposDistintos() As IEnumerable(Of String)
        Dim l As New List(Of String)
        For Each i In lista
            If l.TrueForAll(Function(s) s.ToUpperInvariant <> i.ToUpperInvariant) Then l.Add(i)
        Next
        Return l

    End Function
    Public Overrides Function ToString() As String
        Dim r As New Text.StringBuilder
        Dim lisDist As IEnumerable(Of String) = CamposDistintos()
        If lisDist.Count = 1 AndAlso lisDist.Single.Lineas.Count = 1 Then
            r.AppendLine("GROUP BY " & lisDist.Single)
        Else
            If lisDist.Count > 0 Then
                r.AppendLine("GROUP BY")
                r.AppendLine(String.Join("," & vbCrLf, lisDist).Tabulado)
            End If
        End If
        Return r.ToString
    End Function

End Class
