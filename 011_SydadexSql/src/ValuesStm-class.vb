''' <summary>
''' Represents one cell of a row constructor or select list and renders it as text for the target
''' chosen by the config. The constructor sets one of four shapes: a nested set of rows, a plain
''' column, an expression bound to a variable name, or an expression with a column alias. Code
''' checks the fields in that order to pick the output form. WithAlias rebuilds a cell under a new
''' column name when a row set is given column names.
''' </summary>
Friend Class Cell
    Inherits ScriptNode
    Friend ReadOnly Rows As RowsValue
    Friend ReadOnly Column As Column
    Private ReadOnly VariableName As VariableName
    Private ReadOnly Expression As Expression
    Friend ReadOnly ColumnAlias As ColumnAlias

    Public Sub New(rows As RowsValue)
        Me.Rows = rows
    End Sub

    Public Sub New(col As Column)
        Me.Column = col
    End Sub

    Friend Sub New(variable As VariableName, [Expr] As Expression)
        Me.VariableName = variable
        Me.Expression = [Expr]
    End Sub

    Friend Sub New([Expr] As Expression, [Alias] As ColumnAlias)
        Me.Expression = [Expr]
        Me.ColumnAlias = [Alias]
        ' The Column is built from the same expression and alias, so this cell also exposes a
        ' column; Code still renders it through the alias branch because Expression is set.
        Me.Column = New Column([Expr], Me.ColumnAlias)
    End Sub

    ''' <summary>
    ''' The same cell named as the column given (VALUES ... AS alias(columns)).
    ''' </summary>
    Friend Function WithAlias(columnName As ColumnName) As Cell
        ' Prefers the cell's own expression and otherwise takes the one inside its column; a cell
        ' with neither, such as one wrapping only a row set, is returned unchanged.
        Dim expr = If(Me.Expression, Me.Column?.Expression)
        If expr Is Nothing Then Return Me
        ' The new alias carries only the given column name, so any alias this cell already had is
        ' replaced rather than combined.
        Return New Cell(expr, New ColumnAlias(columnName, Nothing))
    End Function

    Friend Overrides Function Code(config As Config) As SqlString
        ' A bare column is rendered only when no expression was given; cells from the
        ' expression-and-alias constructor also hold a Column and must fall through to the alias
        ' branch.
        If Me.Column IsNot Nothing And Me.Expression Is Nothing Then
            Return Me.Column.Code(config)
        ElseIf Me.Rows IsNot Nothing Then
            Return Me.Rows.Code(config)
        End If

        Dim codigo = Me.Expression.Code(config)
        If Me.VariableName IsNot Nothing Then
            ' The variable binding depends on the target: an expression 1 bound to x becomes "1 AS
            ' x" for SQL and "x=1" otherwise.
            If config.IsSql Then
                Return $"{codigo} AS {Me.VariableName.Code(config)}"
            Else
                Return $"{Me.VariableName.Code(config)}={codigo}"
            End If
        ElseIf Me.ColumnAlias IsNot Nothing Then
            Return $"{codigo} AS {Me.ColumnAlias.Code(config)}"
        End If
        ' An expression with neither a variable nor an alias is rendered on its own.
        Return codigo
    End Function
End Class

#If False Then ' other copy: RowsValue and CellList stand in 006 RowsValue.vb (fuller)
Class RowsValue
    Inherits br
    Implements CustomSelect
    Private Property Columns As ColumnsClause Implements CustomSelect.Columns
    Friend ReadOnly Items As New List(Of CellList)
    Public Sub New(item As CellList)
        Me.Items.Add(item)
    End Sub

    Public Sub New(items As IEnumerable(Of CellList))
        Me.Items.AddRange(items)
        Me.Columns = New ColumnsClause(Me.Filas.First.Columns)
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        If Not config.IsSql Then
            Return Me.RowsCode(config)
        End If
        Return String.Join(vbCrLf & "UNION ", Me.Filas.Select(Function(f) f.Code(config)))
    End Function

    Function RowsCode(config As Config) As String
        Dim sb As New System.Text.StringBuilder
        If Me.Items.Count = 1 Then
            sb.AppendLine($"ROWS (({Me.Items.Single.Code(config)}))")
        Else
            sb.AppendLine("ROWS (")
            For Each r In Me.Items
                sb.AppendLine((($"({r.Code(config)})").Tabulado))
            Next
            sb.AppendLine(")")
        End If
        Return sb.ToString
    End Function

    Public Function Filas() As IEnumerable(Of CeldaFila)
        Return Me.Items.SelectMany(Function(i) i.Filas())
    End Function

    Public Overrides Function Value() As Object
        Return Me
    End Function

    Public Function Nombres() As IEnumerable(Of String)
        Return Me.Filas.First.Nombres
    End Function

    Friend Overrides Function Subexpresiones() As IEnumerable(Of Expression)
        Throw New NotImplementedException()
    End Function
End Class

Friend Class CellList
    Inherits ScriptNodeList(Of Cell)
    Public Sub New(col As ColumnsClause)
        'Para crear la lista de celdas en un INSERT SELECT /Update
        Dim cells = (From c In col.ColumnList.Items Select New Cell(c))
        MyBase.Items.AddRange(cells)
    End Sub

    Public Sub New(item As Cell)
        MyBase.New(item)
    End Sub

    Public Function Filas() As IEnumerable(Of CeldaFila)
        Dim r As New List(Of CeldaFila) From {New CeldaFila()}
        For Each c In Me.Items
            Dim NewCont As New List(Of CeldaFila)
            For Each f In r
                If c.Rows Is Nothing Then
                    NewCont.Add(New CeldaFila(f, c))
                Else
                    For Each u In c.Rows.Filas()
                        NewCont.Add(CeldaFila.ConcatenaFilas(f, u))
                    Next
                End If
            Next
            r = NewCont
        Next
        Return r
    End Function

End Class
#End If
