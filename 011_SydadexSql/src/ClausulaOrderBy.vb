''' <summary>
''' Renders ORDER BY from lista. A lone single-line item goes inline. Otherwise items are
''' deduplicated with exact, case-sensitive matching and listed comma-separated on lines indented
''' two spaces. An empty list gives an empty string.
''' </summary>
Friend Class ClausulaOrderBy
    Inherits Clausula

    Public Sub New(items As IEnumerable(Of String))
        MyBase.New(items)
    End Sub
    Public Overrides Function ToString() As String
        Dim r As New Text.StringBuilder
        If lista.Count = 1 AndAlso lista.Single.Lineas.Count = 1 Then
            r.AppendLine("ORDER BY " & lista.Single)
        Else
            If lista.Count > 0 Then
                r.AppendLine("ORDER BY")
                r.AppendLine("  " & String.Join("," & vbCrLf & "  ", lista.Distinct))
            End If
        End If
        Return r.ToString
    End Function

End Class
