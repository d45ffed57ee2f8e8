' Turns selected DataRows into SQL filter text. Each Fila keeps, per query column, the row's value
' already formatted as SQL text. FilasSeleccionadas collects those rows, matches DataRows against
' them, and RenreVo yields WHERE fragments built from the enabled filtering columns.
Imports System.Data
Imports Sydadex.Sql

Public Class FilasSeleccionadas
    Inherits List(Of Fila)
    Private ReadOnly Columns As List(Of QueryColumn)
    ''' <summary>
    ''' Copy of the rows given at construction, kept apart from the derived Fila entries.
    ''' </summary>
    Friend DataRowsIniciales As List(Of DataRow)

    Public Sub New(consulta As Query, rows As IEnumerable(Of DataRow))
        Me.New(consulta.Columns.ToList, rows)

    End Sub

    Public Sub New(columns As List(Of QueryColumn), rows As IEnumerable(Of DataRow))
        Me.Columns = columns
        Me.AddRange(rows.Select(Function(r) New Fila(columns, r)))
        Me.DataRowsIniciales = rows.ToList
    End Sub

    Public Function EstaSeleccionado(row As DataRow) As Boolean
        Return Me.Any(Function(f) f.Es(row))
    End Function

    ''' <summary>
    ''' For example, rows (A=1,B=2) and (A=1,B=3) yield "A=1" and then "B IN (2,3)".
    ''' </summary>
    Friend Iterator Function RenreVo() As IEnumerable(Of String)
        Dim ColumnasEnFiltro = Me.Columns.Where(Function(col) col.IsFilteringWhenSelected AndAlso col.IsEnabled).ToList
        If ColumnasEnFiltro.Count <> 0 And Me.Count <> 0 Then
            Dim OtrasColumnas As New List(Of QueryColumn)
            For Each Columna In ColumnasEnFiltro
                ' A column whose value is shared by every selected row is reduced to one equality
                ' taken from the first row.
                If Me.ValoresDistintosEn(Columna).Count = 1 Then
                    Yield Me.First.FiltroDe(Columna)
                Else
                    OtrasColumnas.Add(Columna)
                End If
            Next
            If OtrasColumnas.Count = 1 Then
                Dim ColumnaUniqueGrupo = OtrasColumnas.Single
                Dim ValoresDistintos = Me.ValoresDistintosEn(ColumnaUniqueGrupo).ToList

                ' NULL cannot match inside IN, so it gets its own IS NULL test. Two or more
                ' distinct values guarantee the IN list is never empty.
                If ValoresDistintos.Contains("NULL") Then
                    Yield $"({ColumnaUniqueGrupo.RenreVoForFilter} IS NULL OR {ColumnaUniqueGrupo.RenreVoForFilter} IN ({String.Join(",", ValoresDistintos.Where(Function(v) v <> "NULL"))}))"
                Else

                    Yield $"{ColumnaUniqueGrupo.RenreVoForFilter} IN ({String.Join(",", ValoresDistintos)})"
                End If
            ElseIf OtrasColumnas.Count > 1 Then
                ' With several varying columns, each row becomes a parenthesized AND of its
                ' values, and the rows are joined with OR.
                Yield "(" & vbCrLf & String.Join(vbCrLf & "OR", Me.Select(Function(fila) Sydadex.Sql.ExtensionesDeString.Entreparentesis(fila.FiltroDe(OtrasColumnas)))).Tabulado & vbCrLf & ")"
            End If

        End If
    End Function

    ''' <summary>
    ''' Values are sorted as text before Distinct, so IN lists come out in text order.
    ''' </summary>
    Private Function ValoresDistintosEn(columna As QueryColumn) As IEnumerable(Of String)
        Return Me.Select(Function(fila) fila(columna)).OrderBy(Function(s) s).Distinct
    End Function

End Class

Public Class Fila
    Inherits Dictionary(Of QueryColumn, String)

    Public Sub New(columnas As IEnumerable(Of QueryColumn), row As DataRow)
        For Each columna In columnas
            Me.Add(columna, row.ToSqlFormat(columna.AliasForFilter))
        Next
    End Sub

    ''' <summary>
    ''' A row matches only when every stored column value equals the row's freshly formatted value.
    ''' </summary>
    Public Function Es(row As DataRow) As Boolean
        Return Me.Keys.All(Function(Key) row.ToSqlFormat(Key.AliasForFilter) = Me(Key))
    End Function

    Public Function FiltroDe(columnas As IEnumerable(Of QueryColumn)) As String
        Return String.Join(" AND ", columnas.Select(Function(col) FiltroDe(col)))
    End Function

    Public Function FiltroDe(columna As QueryColumn) As String
        Dim name = $"{columna.RenreVoForFilter}"
        Dim Value = Me(columna)
        ' The stored text "NULL" becomes an IS NULL test. Other values are already SQL-formatted
        ' and are appended after "=".
        Return $"{name}{If(Value = "NULL", " IS NULL", "=" & Value)}"
    End Function

End Class
