' Holds the clauses of a SELECT, and Code writes them in the order SELECT, INTO, FROM, snowflake
' check, WHERE, GROUP BY, HAVING, QUALIFY, ORDER BY and Limit. SQL only converts Code's result.
' The subquery constructors wrap the subquery in a ClausulaFrom and set WHERE, while the
' columns-only form leaves FROM Nothing. Without FROM, only SELECT and INTO are written, and the
' text may be collapsed to one line.
Imports System.Text

Friend Class SentenciaSelect
    Implements ISql

    Public Property Nombre As String Implements ISql.Nombre
    Public Property ClausulaSelect As ClausulaSelect

    Public Property ClausulaFrom As IClausulaFrom

    Public Property ClausulasWhere As ClausulaWhere

    Public Property ClausulasHaving As ClausulaHaving

    Public Property ClausulasQualify As ClausulaQualify

    Public Property ClausulaGroupBy As ClausulaGroupBy

    Public Property ClausulasOrderBy As ClausulaOrderBy

    Public Property ClausulaInto As String

    Public Property CheckSnowflake As Checksnowflake

    ''' <summary>
    ''' Appended verbatim after ORDER BY with no separator, so it must carry its own keyword and
    ''' spacing.
    ''' </summary>
    Public Property Limit As String = Nothing

    Public Sub New()

    End Sub

    Public Sub New(columns As IEnumerable(Of String), subquery As SentenciaSelect)
        Me.New(columns, New SentenciaSQL("subquery", subquery))
    End Sub
    Public Sub New(columns As IEnumerable(Of String), subquery As SentenciaSQL)
        ' The DirectCast picks the ClausulaWhere overload, leaving WHERE as Nothing.
        Me.New(columns, subquery, DirectCast(Nothing, ClausulaWhere))
    End Sub

    Public Sub New(columns As IEnumerable(Of String), subquery As SentenciaSQL, predicates As PredicateList)
        Me.New(columns, subquery, New ClausulaWhere(predicates))
    End Sub
    Public Sub New(columns As IEnumerable(Of String), subquery As SentenciaSQL, predicate As ClausulaWhere)
        ' Chaining to the columns-only constructor creates the ClausulaSelect before FROM and
        ' WHERE are set.
        Me.New(columns)

        Me.ClausulaFrom = New ClausulaFrom(subquery)

        ClausulasWhere = predicate
    End Sub

    Public Sub New(columns As IEnumerable(Of String))
        Me.ClausulaSelect = New ClausulaSelect(columns)
    End Sub

    Public Function Code(config As Config) As SqlString
        Dim sb As New StringBuilder
        sb.Append(Me.ClausulaSelect.ToString)

        If Not String.IsNullOrEmpty(Me.ClausulaInto) Then
            sb.AppendLine("INTO " & Me.ClausulaInto)
        End If

        If Me.ClausulaFrom IsNot Nothing Then

            sb.Append(CStr(Me.ClausulaFrom.Code(config)))

            ' The snowflake check is only written for RenreVo output, right after FROM and before
            ' WHERE.
            If config.IsRenreVo And CheckSnowflake IsNot Nothing Then
                sb.AppendLine(CStr(CheckSnowflake.Code(config)))
            End If
            ' Every clause after FROM is written only when FROM exists; without FROM they are
            ' ignored.
            If ClausulasWhere IsNot Nothing Then sb.Append(ClausulasWhere.ToString)

            If Me.ClausulaGroupBy IsNot Nothing Then
                sb.Append(Me.ClausulaGroupBy.ToString)
            End If

            If Me.ClausulasHaving IsNot Nothing Then sb.Append(Me.ClausulasHaving.ToString)

            If Me.ClausulasQualify IsNot Nothing Then sb.Append(Me.ClausulasQualify.ToString)

            If Me.ClausulasOrderBy IsNot Nothing Then
                sb.Append(Me.ClausulasOrderBy.ToString)
            End If

            If Me.Limit IsNot Nothing Then
                sb.Append(Me.Limit)
            End If

            Return sb.ToString
        Else
            'Una sentencia SELECT sin FROM
            Dim lineasSelect = sb.ToString.TrimEndWhitespaces.LinesCount - 1
            ' Columns a and b give three lines, so the value is 2, which is not more than 2
            ' columns, and the text is collapsed; a column spanning several lines pushes the count
            ' above the number of columns and keeps the layout.
            If lineasSelect <= ClausulaSelect.NumColumns Then
                Return sb.ToString.EnUnaLinea
            Else
                Return sb.ToString.TrimEndWhitespaces
            End If

        End If
    End Function

    Public Function SQL(config As Config) As String Implements ISql.SQL
        Return CStr(Code(config))
    End Function

    Public Function EsSelect() As Boolean Implements ISql.EsSelect
        Return True
    End Function

End Class
