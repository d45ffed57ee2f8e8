' Renders a DELETE FROM statement for one table, with optional filters combined by AND. Nombre is
' fixed at "DELETE", and assigning it throws.
Imports System.Text

Friend Class SentenciaDelete
    Implements ISql

    Property NombreTabla As String
    Property Filtros As IEnumerable(Of String)
    Sub New(ByVal tabla As String, ByVal filtros As IEnumerable(Of String))
        Me.NombreTabla = tabla
        Me.Filtros = filtros
    End Sub

    Public Property Nombre As String Implements ISql.Nombre
        Get
            Return "DELETE"
        End Get
        Set(ByVal value As String)
            Throw New QueryException("Not aplicable", Nothing)
        End Set
    End Property

    Public Function SQL(ByVal config As Config) As String Implements ISql.SQL
        Dim sb As New StringBuilder
        sb.AppendLine(String.Format("DELETE FROM {0}", NombreTabla.EncorchetaConsiderandoPuntos))
        ' With no filters, the WHERE line is left out entirely and every row matches. Each filter
        ' after the first goes on its own line prefixed by "AND ".
        If Filtros.Count <> 0 Then
            sb.AppendLine("WHERE")
            sb.AppendLine(String.Join(vbCrLf & "AND ", Filtros).Tabulado)
        End If
        ' Trailing line breaks are trimmed before the semicolon is appended. A single CRLF is then
        ' added back, unlike the TRUNCATE and INSERT output.
        Return sb.ToString.TrimCrLf & ";" & vbCrLf
    End Function

    Public Function EsSelect() As Boolean Implements ISql.EsSelect
        Return False
    End Function
End Class
