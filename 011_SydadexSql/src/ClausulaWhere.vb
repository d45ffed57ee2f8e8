''' <summary>
''' Renders the WHERE clause from lista after Filtros drops Nothing entries. One single-line filter
''' goes inline. Otherwise exact duplicates are removed, and the filters are joined by AND, or by OR
''' when the constructor got TiposUnionFiltros.OR, with the block indented by Tabulado. The
''' single-filter check counts before deduplication, so two identical filters still take the
''' multi-line form. No filters give an empty string.
''' </summary>
Friend Class ClausulaWhere
    Inherits Clausula
    Private _EsOr As Boolean

    Property EsOr As Boolean
        Get
            Return _EsOr
        End Get
        Set(value As Boolean)
            _EsOr = value
        End Set
    End Property
    Public Function Filtros() As IEnumerable(Of String)
        Return lista.Where(Function(f) f IsNot Nothing).ToList
    End Function


    Public Sub New(items As IEnumerable(Of String))
        MyBase.New(items)

        Me.EsOr = False

    End Sub
    Public Sub New(items As IEnumerable(Of String), tipo As TiposUnionFiltros)
        MyBase.New(items)

        Me.EsOr = False
        Me.EsOr = tipo = TiposUnionFiltros.OR
    End Sub
    Public Overrides Function ToString() As String
        Dim s As New Text.StringBuilder
        Dim f = Filtros()
        If f.Count = 1 AndAlso f.Single.Lineas.Count = 1 Then
            s.AppendLine("WHERE " & f.Single)
        Else
            If f.Count > 0 Then
                s.AppendLine("WHERE")
                Dim d = If(Me.EsOr, "OR ", "AND ")
                s.AppendLine(String.Join(vbNewLine & d, f.Distinct).Tabulado)
            End If
        End If
        Return s.ToString
    End Function
End Class
