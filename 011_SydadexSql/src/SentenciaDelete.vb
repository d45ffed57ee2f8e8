''' <summary>
''' Renders DELETE FROM for one table, with its filters joined by AND under WHERE; config is ignored
''' and the Nombre setter throws QueryException.
''' </summary>
Friend Class SentenciaDelete
    Implements ISql

    Public Property NombreTabla As String

    Public Property Filtros As IEnumerable(Of String)

    Public Sub New(tabla As String, filtros As IEnumerable(Of String))
        Me.NombreTabla = tabla
        Me.Filtros = filtros
    End Sub

    Public Property Nombre() As String Implements ISql.Nombre
        Get
            Return "DELETE"
        End Get
        Set(value As String)
            Throw New QueryException("Not aplicable", Nothing)
        End Set
    End Property

    Public Function SQL(config As Config) As String Implements ISql.SQL
        Dim _stb As New Text.StringBuilder()

        _stb.AppendLine($"DELETE FROM {NombreTabla.EncorchetaConsiderandoPuntos()}")

        ' Count is converted to Boolean, so any nonzero count writes WHERE; with no filters the
        ' statement has no WHERE at all.
        If Filtros.Count Then
            _stb.AppendLine("WHERE")
            _stb.AppendLine(String.Join(vbCrLf + "AND ", Filtros).Tabulado)
        End If

        ' TrimCrLf removes the trailing break so the semicolon closes the last line, and a fresh
        ' break is added after it.
        Return _stb.ToString.TrimCrLf & ";" & vbCrLf
    End Function

    Public Function EsSelect() As Boolean Implements ISql.EsSelect
        Return False
    End Function
End Class
