' Keeps a selection of data rows as Fila snapshots over the query's filterable columns and turns
' it into SQL filter fragments. RenreVo yields an equality for each column whose value is the same
' in every selected row. Columns that vary get one IN list if only one varies, or else an OR of
' per-row AND groups.
Imports Sydadex.Sql

Public Class FilasSeleccionadas
    Inherits List(Of Fila)
    Private ReadOnly Columns As List(Of SydadexQueryColumn)

    Friend DataRowsIniciales As List(Of DataRow)

    Public Sub New(consulta As SydadexQuery, rows As IEnumerable(Of DataRow))
        Columns = consulta.Columns.Select(Function(c) DirectCast(c, SydadexQueryColumn)).Where(Function(c) c.AllowFiltering).ToList()
        AddRange(rows.Select(Function(r) New Fila(Columns, r)))
        DataRowsIniciales = rows.ToList()
    End Sub

    Public Function EstaSeleccionado(row As DataRow) As Boolean
        Return Me.Any(Function(f) f.Es(row))
    End Function

    Private Function ValoresDistintosEn(columna As SydadexQueryColumn) As IEnumerable(Of String)
        ' Values are sorted before Distinct, so IN lists come out in ascending text order; e.g.
        ' 3,1,3 gives 1,3.
        Return Me.Select(Function(row) New With {.Fila = row, .Valor = row(columna)}).OrderBy(Function(c) c.Valor).Select(Function(c) c.Valor).Distinct()
    End Function

    Friend Iterator Function RenreVo() As IEnumerable(Of String)
        Dim columnasParaFiltrar = Columns.Where(Function(col) col.IsFilteringWhenSelected AndAlso col.IsEnabled).ToList()

        If columnasParaFiltrar.Count = 0 Or Count = 0 Then Exit Function

        Dim columnasOrFilter = New With {
            .Columnas = New List(Of SydadexQueryColumn)
        }

        'Determinar filtro para columnas que contienen un único valor y completar filters
        For Each col In columnasParaFiltrar
            Dim valores = ValoresDistintosEn(col).ToList()
            If valores.Count = 1 Then
                ' Every row holds this value, so the first row's condition stands for all of them.
                Yield Me.First().FiltroDe(col)
            Else
                columnasOrFilter.Columnas.Add(col)
            End If
        Next

        If columnasOrFilter.Columnas.Count = 1 Then
            Dim col = columnasOrFilter.Columnas.Single

            Dim validValues = ValoresDistintosEn(col).ToList()
            If validValues.Contains("NULL") Then
                ' IN never matches NULL, so NULL gets its own IS NULL test; e.g. NULL,'A','B'
                ' gives (c IS NULL OR c IN ('A','B')). At least two distinct values reach here, so
                ' the IN list is never empty.
                Yield String.Format("({0} IS NULL OR {0} IN ({1}))", col.RenreVoForFilter, String.Join(",", validValues.Where(Function(v) v <> "NULL")))
            Else
                Yield $"{col.RenreVoForFilter} IN ({String.Join(",", validValues)})"
            End If
            Exit Function
        End If

        If columnasOrFilter.Columnas.Count > 1 Then
            ' With several varying columns, separate IN lists would admit unselected combinations,
            ' so each row contributes its own AND group over just those columns.
            Yield "(" & vbCrLf & (
                        String.Join(vbCrLf & "OR", Me.Select(Function(fila) fila.FiltroDe(columnasOrFilter.Columnas).Entreparentesis())).Tabulado()
                    ) & vbCrLf & ")"
        End If
    End Function


End Class
