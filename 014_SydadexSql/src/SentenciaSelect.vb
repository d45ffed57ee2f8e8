' Builds the text of SQL statements from clause objects: a SELECT statement with its SELECT,
' WHERE, HAVING and QUALIFY clauses, a SET clause, and the WHEN NOT MATCHED BY SOURCE branch of a
' MERGE. Each clause class renders its own item list through ToString, joining items with line
' breaks and connectors. SentenciaSelect.Code joins the filled clauses in a fixed order. Clauses
' after FROM are written only when a FROM clause is set; without FROM, the SELECT text alone is
' returned, collapsed onto one line when it is short.
Imports System.Text

Friend Class ClausulaWhenNotMatchedBySource
    Private ClausulaSet As ClausulaSet
    Public Property Filtros As IEnumerable(Of String) = New List(Of String)
    Public Property Delete As Boolean = False

    ''' <summary>
    ''' Used only when Filtros is empty: if set, the branch is limited to target rows where this
    ''' column is still NULL.
    ''' </summary>
    Private ReadOnly DeletedDateColumnName As String

#Region "Constructor"

    Sub New(setItems As IEnumerable(Of String), deleteDate As String)
        ClausulaSet = New ClausulaSet(setItems)
        DeletedDateColumnName = deleteDate
    End Sub

#End Region

    ''' <summary>
    ''' Filtros take precedence over DeletedDateColumnName. Filters are joined with AND, one per
    ''' line. Each line after the first is then indented by the 32 characters of "WHEN NOT MATCHED
    ''' BY SOURCE AND (", so for "a = 1" and "b = 2" the second line is 32 spaces then "AND b = 2)
    ''' THEN".
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sb As New StringBuilder
        If Not Filtros.IsNullOrEmpty Then
            Dim filters =
                String.Join(vbCrLf & "AND ", Filtros)
            Dim indent = "WHEN NOT MATCHED BY SOURCE AND (".ToCharArray.Count
            Dim HealedFilters =
                String.Join(vbCrLf & New String(" "c, indent), filters.Lines)
            sb.AppendLine(Format("WHEN NOT MATCHED BY SOURCE AND ({0}) THEN", HealedFilters))
        Else
            If DeletedDateColumnName Is Nothing Then
                sb.AppendLine("WHEN NOT MATCHED BY SOURCE THEN")
            Else
                sb.AppendLine($"WHEN NOT MATCHED BY SOURCE AND ({DeletedDateColumnName.EncorchetaSiToca} IS NULL) THEN")
            End If
        End If
        ' For UPDATE, TrimStart drops the SET clause's leading whitespace so the output reads
        ' "UPDATE SET" on one line. The trailing line break comes from ClausulaSet's own
        ' AppendLine.
        If [Delete] Then
            sb.AppendLine("DELETE".Tabulado)
        Else
            sb.Append("UPDATE".Tabulado)
            sb.Append(" " & ClausulaSet.ToString.Tabulado().TrimStart)
        End If
        Return sb.ToString
    End Function

End Class

Friend Class ClausulaSet
    Inherits Clausula

    Sub New(items As IEnumerable(Of String))
        MyBase.New(items)
    End Sub

    Public Overrides Function ToString() As String
        Dim sb As New StringBuilder
        sb.AppendLine("SET")
        ' Each item gets two leading spaces and a comma before the line break, so ["a = 1", "b =
        ' 2"] renders as "SET", "  a = 1,", "  b = 2".
        sb.AppendLine(String.Join("," & vbCrLf, lista.ConvertAll(Function(s) "  " & s)))
        Return sb.ToString
    End Function

End Class

''' <summary>
''' Una sentencia SELECT
''' </summary>

Friend Class SentenciaSelect

    Implements ISql

#Region "Constructor"

    Public Property Nombre As String
    Public Property ClausulaSelect As ClausulaSelect
    Public Property ClausulaFrom As IClausulaFrom
    Public Property ClausulasWhere As ClausulaWhere
    Public Property ClausulasHaving As ClausulaHaving
    Public Property ClausulasQualify As ClausulaQualify
    Public Property ClausulaGroupBy As ClausulaGroupBy
    Public Property ClausulasOrderBy As ClausulaOrderBy
    Public Property ClausulaInto As String
    Public Property CheckSnowflake As Checksnowflake
    Public Property Limit As String = Nothing

    Public Sub New()
    End Sub

    Public Sub New(columns As IEnumerable(Of String), subquery As SentenciaSelect)

        ' The subquery is wrapped in a SentenciaSQL named "subquery" before it goes into the FROM
        ' clause.
        Me.New(columns, New SentenciaSQL("subquery", subquery))

    End Sub

    Public Sub New(columns As IEnumerable(Of String), subquery As SentenciaSQL)

        ' The CType picks the ClausulaWhere overload, because a bare Nothing would match both it
        ' and the PredicateList overload. The result is a SELECT with no WHERE.
        Me.New(columns, subquery, CType(Nothing, ClausulaWhere))

    End Sub

    Public Sub New(columns As IEnumerable(Of String), subquery As SentenciaSQL, predicates As PredicateList)

        Me.New(columns, subquery, New ClausulaWhere(predicates))

    End Sub

    Public Sub New(columns As IEnumerable(Of String), subquery As SentenciaSQL, predicate As ClausulaWhere)

        Me.New(columns)
        Me.ClausulaFrom = New ClausulaFrom(subquery)
        Me.ClausulasWhere = predicate

    End Sub

    Public Sub New(columns As IEnumerable(Of String))

        Me.ClausulaSelect = New ClausulaSelect(columns)

    End Sub

#End Region

    ''' <summary>
    ''' ClausulaSelect is read without a null check, so the parameterless constructor's object must
    ''' have it set before this call. The order is SELECT, INTO, FROM, CheckSnowflake, WHERE, GROUP
    ''' BY, HAVING, QUALIFY, ORDER BY, then Limit, which is appended as-is with no line break added.
    ''' </summary>
    Public Function Code(config As Config) As SqlString

        Dim sb As New StringBuilder
        sb.Append(Me.ClausulaSelect.ToString)

        If Not String.IsNullOrEmpty(ClausulaInto) Then
            sb.AppendLine($"INTO {ClausulaInto}")
        End If


        If Me.ClausulaFrom IsNot Nothing Then

            sb.Append(CType(Me.ClausulaFrom.Code(config), String))

            ' CheckSnowflake goes between FROM and WHERE, and only when config.IsRenreVo is
            ' set.
            If config.IsRenreVo Then
                sb.AppendLineIfNotNull(CheckSnowflake?.Code(config))
            End If

            If ClausulasWhere IsNot Nothing Then
                sb.Append(ClausulasWhere.ToString)
            End If

            If Me.ClausulaGroupBy IsNot Nothing Then
                sb.Append(Me.ClausulaGroupBy.ToString)
            End If

            If ClausulasHaving IsNot Nothing Then
                sb.Append(ClausulasHaving.ToString)
            End If

            If ClausulasQualify IsNot Nothing Then
                sb.Append(ClausulasQualify.ToString)
            End If

            If Me.ClausulasOrderBy IsNot Nothing Then
                sb.Append(Me.ClausulasOrderBy.ToString)
            End If

            If Limit IsNot Nothing Then
                sb.Append(Limit)
            End If

            Return sb.ToString

        Else

            ' Without FROM, the line count after trimming is reduced by one for the SELECT header.
            ' For two single-line columns that gives 3 - 1 = 2 <= NumColumns, so the text is
            ' collapsed. A column that spans several lines (or an INTO line) raises the count, and
            ' the multiline form is kept.
            Dim [partial] = sb.ToString
            Dim numLines = [partial].TrimEndWhitespaces.LinesCount - 1

            If numLines <= Me.ClausulaSelect.NumColumns Then
                Return [partial].EnUnaLinea
            Else
                Return [partial].TrimEndWhitespaces
            End If

        End If

    End Function

    Public Overloads Function SQL(config As Config) As String Implements ISql.SQL
        Return Me.Code(config)
    End Function

    ''' <summary>
    ''' Always True; this class answers ISql as a SELECT.
    ''' </summary>
    Public Function EsSelect() As Boolean Implements ISql.EsSelect
        Return True
    End Function

End Class

Friend Class ClausulaSelect
    Inherits Clausula

#Region "Constructor"

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Número de columnas
    ''' </summary>

    Public ReadOnly Property NumColumns As Integer
        Get
            ' Counts items, not rendered lines; Code compares it against the rendered line count.
            Return lista.Count
        End Get
    End Property

#End Region

    Sub New(items As IEnumerable(Of String))
        Me.New(String.Empty, items)
    End Sub

    Friend Property Modificador As String

    Sub New(modif As String, items As IEnumerable(Of String))
        MyBase.New(items)
        Modificador = modif
    End Sub

    ''' <summary>
    ''' Modificador, when not empty, follows SELECT, as in "SELECT DISTINCT". A single one-line item
    ''' stays on the header line; otherwise the items go below it, joined by comma and line break
    ''' and passed through Tabulado.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sb As New StringBuilder
        Dim cabecera =
            If(Modificador = String.Empty, "SELECT", "SELECT " & Modificador)
        If lista.Count = 1 AndAlso lista.Single = "*" Then
            sb.AppendLine(cabecera & " *")
        ElseIf lista.Count = 1 AndAlso lista.Single.Lines.Count = 1 Then
            sb.AppendLine(cabecera & " " & lista.Single)
        Else
            sb.AppendLine(cabecera)
            sb.AppendLine(String.Join($",{vbCrLf}", lista).Tabulado)
        End If
        Return sb.ToString
    End Function
End Class

Friend Class ClausulaWhere
    Inherits Clausula
    Public Property EsOr As Boolean = False
    Sub New(items As IEnumerable(Of String))
        MyBase.New(items)
    End Sub

    Sub New(items As IEnumerable(Of String), tipo As TiposUnionFiltros)
        MyBase.New(items)
        ' EsOr is True only for TiposUnionFiltros.OR; every other value joins filters with AND.
        EsOr = tipo = TiposUnionFiltros.OR
    End Sub

    Public Overrides Function ToString() As String

        Dim sb As New StringBuilder
        ' Filtros drops Nothing entries, so null items never reach the output. An empty list
        ' yields an empty string, which Code appends as nothing.
        Dim filtrosValidos = Me.Filtros

        If filtrosValidos.Count = 1 AndAlso filtrosValidos.Single().Lines.Count = 1 Then
            sb.AppendLine("WHERE " & filtrosValidos.Single)
        ElseIf filtrosValidos.Count > 0 Then
            sb.AppendLine("WHERE")
            Dim conector =
                If(EsOr,
                    "OR ",
                    "AND ")
            ' Distinct applies only in this branch and after the count check, so ["x = 1", "x =
            ' 1"] still prints "WHERE" on its own line, followed by a single filter.
            sb.AppendLine(String.Join(vbCrLf & conector, filtrosValidos.Distinct).Tabulado)
        End If
        Return sb.ToString

    End Function

    Function Filtros() As IEnumerable(Of String)
        ' Returns a new list on each call rather than a view of lista.
        Return lista.Where(Function(f) f IsNot Nothing).ToList
    End Function


End Class

Partial Friend Class ClausulaHaving
    Inherits Clausula
    Public Property EsOr As Boolean = False
    Sub New(items As IEnumerable(Of String), tipoUnion As TiposUnionFiltros)
        Me.New(items)
        EsOr = tipoUnion = TiposUnionFiltros.OR
    End Sub

    ''' <summary>
    ''' Unlike WHERE, HAVING neither skips Nothing items nor removes duplicates. The first predicate
    ''' gets two spaces, and later ones begin with "  AND " or " OR ".
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sb As New StringBuilder
        If lista.Count = 1 AndAlso lista.Single.Lines.Count = 1 Then

            sb.AppendLine("HAVING " & lista.Single)

        ElseIf lista.Count > 0 Then

            sb.AppendLine("HAVING")
            Dim conector =
                If(EsOr,
                    " OR ",
                    "  AND ")
            sb.AppendLine("  " & String.Join(vbCrLf & conector, lista))

        End If
        Return sb.ToString
    End Function
End Class

Partial Friend Class ClausulaQualify
    Inherits Clausula
    Public Property EsOr As Boolean = False
    Sub New(items As IEnumerable(Of String), tipoUnion As TiposUnionFiltros)
        Me.New(items)
        EsOr = tipoUnion = TiposUnionFiltros.OR
    End Sub

    ''' <summary>
    ''' Mirrors ClausulaHaving with the QUALIFY keyword, including the same connectors and the lack
    ''' of null or duplicate filtering.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sb As New StringBuilder
        If lista.Count = 1 AndAlso lista.Single.Lines.Count = 1 Then

            sb.AppendLine("QUALIFY " & lista.Single)

        ElseIf lista.Count > 0 Then

            sb.AppendLine("QUALIFY")
            Dim conector =
                If(EsOr,
                    " OR ",
                    "  AND ")
            sb.AppendLine("  " & String.Join(vbCrLf & conector, lista))

        End If
        Return sb.ToString
    End Function
End Class
