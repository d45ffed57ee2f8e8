' Renders the HAVING clause from lista, joining conditions with OR or AND as EsOr says. EsOr is
' set from TiposUnionFiltros by the constructor shown here.
Imports System.Linq.Expressions
Partial Friend Class ClausulaHaving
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

    Public Sub New(items As IEnumerable(Of String), tipoUnion As TiposUnionFiltros)
        Me.New(items)
        Me.EsOr = tipoUnion = TiposUnionFiltros.OR
    End Sub
    Public Overrides Function ToString() As String
        Dim s As New Text.StringBuilder
        If lista.Count = 1 AndAlso lista.Single.Lineas.Count = 1 Then
            s.AppendLine("HAVING " & lista.Single)
        Else
            If lista.Count > 0 Then
                s.AppendLine("HAVING")
                ' Each condition after the first is prefixed by the separator. With AND,
                ' "a>1","b<2" gives "HAVING", "  a>1", "  AND b<2".
                Dim d = If(Me.EsOr, " OR ", "  AND ")
                s.AppendLine("  " & String.Join(vbNewLine & d, lista))
            End If
        End If
        Return s.ToString
    End Function

End Class
