''' <summary>
''' Represents a table of literal rows, each row a CellList whose cells may themselves hold nested
''' rows. Filas expands those rows into flat CeldaFila chains. Code either rebuilds the VALUES/ROWS
''' source form or joins one SELECT per expanded row with UNION ALL. SetAnsiNames must run before
''' code generation for the column-alias names to appear in either form.
''' </summary>
Friend Class RowsValue
    Inherits br
    Implements CustomSelect

    ''' <summary>
    ''' Assigned only by the list constructor and by SetAnsiNames, and in both cases taken from the
    ''' first expanded row.
    ''' </summary>
    Private Property Columns As ColumnsClause Implements CustomSelect.Columns
    Friend ReadOnly Items As New List(Of CellList)

    Sub New(item As CellList)
        Items.Add(item)
    End Sub

    Sub New(items As IEnumerable(Of CellList))
        Me.Items.AddRange(items)
        ' Filas.First needs at least one item; the columns are the first expanded row's cells that
        ' carry a non-empty alias.
        Columns = New ColumnsClause(Me.Filas.First.Columns)
    End Sub


    Friend Overrides Function Code(config As Config) As SqlString
        ' For non-RenreVo targets, a row with nested rows yields several SELECTs. For example, a
        ' row (1, R) where R holds two rows gives two SELECTs.
        If config.IsRenreVo Then
            Return RowsCode(config)
        Else
            Return String.Join(vbCrLf & "UNION ALL ", Filas.Select(Function(f) f.Code(config)))
        End If
    End Function

    Friend Sub SetAnsiNames(tableAlias As TableAliasName, columnNames As ColumnNameList)
        ' Every row must have exactly as many cells as declared names, so t(a,b) with a
        ' three-value row throws before any field changes.
        For Each item In Items
            If item.Items.Count <> columnNames.Count() Then
                Throw New QueryException($"La tabla '{tableAlias.Name}' declara {columnNames.Count()} columnas, pero hay filas de VALUES con {item.Items.Count} valores", Nothing)
            End If
        Next
        Me._TableAlias = tableAlias
        Me._ColumnNames = columnNames
        ' The unaliased first row is kept for RenreVo output. Items(0) gets aliased cells so the
        ' first SELECT names the columns, and UNION ALL applies those names to the following
        ' SELECTs.
        OriginalFirstRow = Items.First
        Items(0) = New CellList(OriginalFirstRow.Items.Select(Function(cell, i) cell.WithAlias(columnNames.Items(i))))
        ' This is recomputed because the aliases now exist on the first row.
        Columns = New ColumnsClause(Me.Filas.First.Columns)
    End Sub

    Private OriginalFirstRow As CellList


    Friend ReadOnly Property TableAlias As TableAliasName
    Friend ReadOnly Property ColumnNames As ColumnNameList

    Function RowsCode(config As Config) As String
        Dim sb As New Text.StringBuilder
        ' ColumnNames is set only by SetAnsiNames; the VALUES form uses the original first row so
        ' the aliases are not printed twice.
        If ColumnNames IsNot Nothing Then
            Dim rows As List(Of CellList) = ({OriginalFirstRow}.Concat(Me.Items.Skip(1))).ToList
            Dim sufix = $" AS {TableAlias.Code(config)}({ColumnNames.Code(config)})"
            ' A single row stays on one line, while several rows go one per indented line with
            ' comma separators; the ROWS branch below follows the same rule.
            If rows.Count = 1 Then
                sb.AppendLine($"(VALUES ({rows.Single.Code(config)})){sufix}")
            Else
                sb.AppendLine("(VALUES")
                sb.AppendLine(String.Join("," & vbCrLf, rows.Select(Function(item) $"({item.Code(config)})".Tabulado)))
                sb.AppendLine($"){sufix}")
            End If
        Else
            If Items.Count = 1 Then
                sb.AppendLine($"ROWS (({Items.Single.Code(config)}))")
            Else
                sb.AppendLine("ROWS (")
                sb.AppendLine(String.Join("," & vbCrLf, Items.Select(Function(item) $"({item.Code(config)})".Tabulado)))
                sb.AppendLine(")")
            End If
        End If
        Return sb.ToString
    End Function


    Function Filas() As IEnumerable(Of CeldaFila)
        Return Items.SelectMany(Function(i) i.Filas)
    End Function


    Public Overrides Function Value() As Object
        Return Me
    End Function

    Function Nombres() As IEnumerable(Of String)
        ' Names come from the aliased cells of the first expanded row, so the aliases set on the
        ' first row decide them.
        Return Filas.First.Nombres
    End Function

    Friend Overrides Function Subexpresiones() As IEnumerable(Of Expression)
        Throw New NotImplementedException
    End Function

End Class

''' <summary>
''' A list of cells forming one row; the column constructor builds one cell per column of a
''' ColumnsClause.
''' </summary>
Friend Class CellList
    Inherits ScriptNodeList(Of Cell)

    Sub New(col As ColumnsClause)
        Dim cells = col.ColumnList.Items.Select(Function(c) CType(c, Column)).Select(Function(c) New Cell(c))
        Items.AddRange(cells)
    End Sub

    Sub New(item As Cell)
        MyBase.New(item)
    End Sub

    Sub New(cells As IEnumerable(Of Cell))
        MyBase.New(cells)
    End Sub

    Function Filas() As IEnumerable(Of CeldaFila)
        ' This is a cartesian expansion that starts from an empty root. For cells [x, R] with R
        ' holding rows (y) and (z), the result goes from [x] to [x,y] and [x,z].
        Dim resultado As New List(Of CeldaFila) From {New CeldaFila}
        For Each celda In Items
            Dim nuevas As New List(Of CeldaFila)
            For Each fila In resultado
                If celda.Rows Is Nothing Then
                    nuevas.Add(New CeldaFila(fila, celda))
                Else
                    For Each otra In celda.Rows.Filas
                        nuevas.Add(CeldaFila.ConcatenaFilas(fila, otra))
                    Next
                End If
            Next
            resultado = nuevas
        Next
        Return resultado
    End Function

End Class

Friend Class CeldaFila
    ''' <summary>
    ''' Each instance is an immutable link to the shorter prefix, so expanded rows share their
    ''' common leading cells; the parameterless root has no Cell.
    ''' </summary>
    Private ReadOnly Padre As CeldaFila
    Friend ReadOnly Cell As Cell

    Sub New()
    End Sub

    Sub New(padre As CeldaFila, cell As Cell)
        Me.Cell = cell
        Me.Padre = padre
    End Sub

    Shared Function ConcatenaFilas(primero As CeldaFila, segundo As CeldaFila) As CeldaFila
        ' The cells of segundo are appended as new links on top of primero, and primero itself is
        ' left unchanged.
        Dim resultado = primero
        For Each celda In segundo.Cells
            resultado = New CeldaFila(resultado, celda)
        Next
        Return resultado
    End Function

    Private Function Cells() As IEnumerable(Of Cell)
        Dim lista As New List(Of Cell)
        Dim actual = Me
        ' The walk stops at the root, whose Cell is Nothing; the cells are gathered last-first and
        ' then reversed.
        While actual.Cell IsNot Nothing
            lista.Add(actual.Cell)
            actual = actual.Padre
        End While
        lista.Reverse()
        Return lista
    End Function

    Function Code(config As Config) As String
        Return "SELECT " & String.Join(",", Cells.Select(Function(c) c.Code(config)))
    End Function

    Function RenreVo() As String
        Return "SELECT " & String.Join(",", Cells.Select(Function(c) c.CodeRenreVo)) & ";"
    End Function

    Function Nombres() As IEnumerable(Of String)
        Return Cells.Where(Function(c) c.ColumnAlias IsNot Nothing).Select(Function(c) c.ColumnAlias.Name)
    End Function

    Function Columns() As IEnumerable(Of Column)
        ' Only cells bound to a Column with a non-empty alias count, which matches the aliasing
        ' done by SetAnsiNames.
        Return Cells.Where(Function(c) c.Column IsNot Nothing AndAlso c.Column.AliasName <> String.Empty).Select(Function(c) c.Column).ToList
    End Function

End Class
