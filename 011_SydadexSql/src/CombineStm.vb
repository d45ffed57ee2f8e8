' Builds a COMBINE statement that merges the rows of several WITH queries, either matched on
' shared key columns or stacked with UNION ALL. In SQL mode Code goes through SentenciaQuery,
' which takes its select list from CamposSelect and its FROM from either CLausulaFrom (the first
' query joined to each later one on the keys) or ClausulaFromUnionAll (one SELECT per query,
' padded with NULLs). Otherwise Code writes the statement back in COMBINE syntax. KeyColumns and
' the cached NotKeyColumns decide which columns are matched and which are carried, and AllColumns
' turns them into the Columns clause built in the constructor.
Imports System.Text

Friend Class CombineStm
    Inherits SqlStm
    Implements CustomSelect
    Implements IQueryInstruction

    Public Sub New(combineby As ColumnNameList, joinOption As CombineJoinType?, list As WithList, columns As ColumnList, filtro As WhereClause)
        MyBase.New(InstructionType.Combine)
        Me.CombineBy = combineby
        Me.WithList = list
        Me.JoinOption = joinOption
        Me.CalculateColumns = columns
        Me.WhereClause = filtro
        ' Runs last because AllColumns reads CombineBy, WithList, JoinOption and CalculateColumns,
        ' which must already be assigned.
        Me.Columns = New ColumnsClause(Me.AllColumns())
    End Sub
    Friend Function SentenciaQuery(config As Config) As SentenciaSelect
        Dim q = New SentenciaSelect(CamposSelect(config))
        If IsUnionAll() Then
            q.ClausulaFrom = Me.ClausulaFromUnionAll(config)
        Else
            q.ClausulaFrom = Me.CLausulaFrom(config)
        End If
        ' Only the predicate list is carried into the SQL WHERE; a WhereClause without one adds no
        ' filter.
        Dim pl = Me.WhereClause?.PredicateList
        If pl IsNot Nothing Then
            q.ClausulasWhere = New ClausulaWhere({pl.Code(config).SQL})
        End If
        Return q
    End Function
    Friend Overrides Function Code(config As Config) As SqlString
        ' A keyed combine with no key columns (none named by BY and none PK-marked in the first
        ' query) has nothing to join on, so it fails before any text is built.
        If Not IsUnionAll() And Me.KeyColumns.Count = 0 Then Throw New CronoException("Es necesario especificar los campos combinación del COMBINE (mediante # o mediante BY).")
        Dim c As SqlString
        Dim sb As New StringBuilder
        If config.IsSql Then
            c = SentenciaQuery(config).Code(config)
        Else
            sb.Append("COMBINE")
            If CombineBy IsNot Nothing Then sb.Append($" BY {CombineBy.Code(config).EnUnaLinea}")
            If Me.JoinOption IsNot Nothing Then
                sb.AppendLine($" WITH {Me.CombineJoinType.DescriptionAttribute}")
            Else
                sb.AppendLine()
            End If
            sb.AppendLine(WithList.CodeSoloQueries(config))
            If CalculateColumns IsNot Nothing Then
                sb.AppendLine("CALCULATE")
                Dim columnas = CalculateColumns.Items.Select(Function(col) col.Code(config))
                sb.AppendLine(String.Join("," & vbCrLf, columnas).Tabulado)
            End If
            If Me.WhereClause IsNot Nothing Then sb.AppendLine("WHERE " & Me.WhereClause.Code(config))
            c = sb.ToString
        End If
        Return c
    End Function

    Public ReadOnly Property CombineJoinType As CombineJoinType
        Get
            ' When no join option was given, the combine is treated as a full join.
            Return If(JoinOption, CombineJoinType.FullJoin)
        End Get
    End Property
    Private Function IsUnionAll() As Boolean
        Return Me.CombineJoinType = CombineJoinType.UnionAll
    End Function

    Public ReadOnly Property NotKeyColumns As IEnumerable(Of Column)
        Get
            ' Computed once and cached, so later changes to CombineBy do not alter the result.
            If _CamposNoClave Is Nothing Then
                _CamposNoClave = New List(Of Column)
                ' Aliases are compared upper-cased, and seeding the list with the key aliases
                ' excludes the keys. For UNION ALL the list is emptied so every column is carried.
                ' Example: A(id,x) and B(id,x,y) keyed on id give A.x then B.y, because the first
                ' query's column wins for a shared alias.
                Dim columnasClave = KeyColumns.Select(Function(c) c.AliasName.ToUpperInvariant).ToList
                If IsUnionAll() Then columnasClave.Clear()
                For Each item In WithList.Items
                    For Each c In item.Columns
                        Dim cAlias = c.AliasName.ToUpperInvariant
                        If Not columnasClave.Contains(cAlias) Then
                            columnasClave.Add(cAlias)
                            _CamposNoClave.Add(c)
                        End If
                    Next
                Next
                ' Calculated columns are appended without the duplicate check.
                If CalculateColumns IsNot Nothing Then
                    For Each c In CalculateColumns.Items
                        _CamposNoClave.Add(c)
                    Next
                End If
            End If
            Return _CamposNoClave
        End Get
    End Property
    Public Function ClausulaFromUnionAll(config As Config) As ClausulaFrom
        Dim sb As New StringBuilder
        sb.AppendLine("(")
        ' Each query becomes one SELECT over the same column list, so the branches line up; the
        ' whole is wrapped as derived table u, which CamposSelect reads from.
        Dim query = String.Join(vbCrLf & "UNION ALL ", Me.TablasUnionAll(config))
        sb.AppendLine(query.Tabulado)
        sb.Append(")")
        Return New ClausulaFrom(sb.ToString, "u")
    End Function

    Public Function CLausulaFrom(config As Config) As ClausulaFrom
        Dim d = config.ActualDialect
        Dim first = Me.WithList.Items.First
        ' The first query is the base table: its materialized name unless only the schema is
        ' wanted, and otherwise its own statement in parentheses.
        Dim fromTableString As String = If(first.Materialize And Not config.OnlySchema, String.Format(first.MaterializedName), $"({first.UnionStatement.Code(config).TrimCrLf})")
        ' The alias goes with the table: ClausulaFrom would quote it the SQL Server way.
        Dim q = New ClausulaFrom($"{fromTableString} {first.Nombre.EncorchetaSiToca(d)}")
        Dim camposCombinacion As IEnumerable(Of Column) = KeyColumns

        Dim tablas = {first.Nombre.EncorchetaSiToca(d)}.ToList
        For Each item In Me.WithList.Items.Skip(1)
            Dim ens = New List(Of String)
            For Each c In camposCombinacion
                Dim campo = c.AliasName.EncorchetaSiToca(d)
                Dim itemCampo = $"{item.Nombre.EncorchetaSiToca(d)}.{campo}"
                Dim firstCampo = $"{first.Nombre.EncorchetaSiToca(d)}.{campo}"
                ' In a full join a row coming only from a later query has NULL in the first
                ' query's key, so the left side becomes a coalesce over every table joined so far.
                ' Example: A, B, C keyed on id join B on A.id=B.id and C on
                ' coalesce(A.id,B.id)=C.id.
                If Me.CombineJoinType = CombineJoinType.FullJoin Then firstCampo = Me.Encadena(tablas, c, d)
                ' For a key that allows NULL, two NULLs also count as a match.
                Dim fmt = If(c.HasAllowNullRestriction, "({0}={1} OR {0} IS NULL AND {1} IS NULL)", "{0}={1}")
                ens.Add(String.Format(fmt, firstCampo, itemCampo))
            Next
            Dim en = ens.JoinAND
            fromTableString = If(item.Materialize And Not config.OnlySchema, item.MaterializedName & " " & item.Nombre.EncorchetaSiToca(d), $"{vbCrLf}({item.UnionStatement.SQL(d).TrimCrLf}) AS {item.Nombre.EncorchetaSiToca(d)}".Tabulado)
            ' The join kind is mapped by member name, so JoinType needs a member named like each
            ' CombineJoinType that reaches here.
            Dim joinType As JoinType = Me.CombineJoinType.ToString.ToEnum(Of JoinType)
            Dim join = New ClausulaJoin(joinType, fromTableString, en)
            q.ClausulasJoin.Add(join)
            tablas.Add(item.Nombre)
        Next
        Return q
    End Function
    ''' <summary>The dialect quotes the names: SQL Server by default, the RenreVo that AllColumns reads back.</summary>
    Private Function Encadena(tablas As IEnumerable(Of String), [column] As Column, Optional dialect As SqlDialect = SqlDialect.SQLServer) As String
        Dim st As String
        Dim encadenaTablas = tablas.Select(Function(t) $"{t.EncorchetaSiToca(dialect)}.{[column].AliasName.EncorchetaSiToca(dialect)}").ToList
        If [column].HasDefault Then encadenaTablas.Add([column].DefaultExpression.SQL)
        ' With one entry the bare name is used. Otherwise the first non-NULL value in table order
        ' wins, with the column default, when present, as the last fallback.
        If encadenaTablas.Count = 1 Then Return encadenaTablas.Single Else st = String.Format("coalesce({0})", String.Join(",", encadenaTablas))
        Return st
    End Function

    Public ReadOnly Iterator Property KeyColumns As IEnumerable(Of Column)
        Get
            ' UNION ALL matches on no keys, so it yields none.
            If Me.IsUnionAll Then Return
            Dim columnas = Me.WithList.Items.First.Columns
            If Me.CombineBy IsNot Nothing Then
                ' Keys come only from the first query, in BY order; a BY name with no matching
                ' column there is skipped.
                For Each crit In Me.CombineBy.ColumNames
                    Dim c = columnas.Where(Function(cn) cn.AliasName.EsEquivalente(crit)).FirstOrDefault
                    If c IsNot Nothing Then Yield c
                Next

            Else
                ' Without BY, the PK-marked columns of the first query are the keys.
                For Each c In columnas
                    If c.TieneMarcaPK Then Yield c
                Next
            End If
        End Get
    End Property
    Private Iterator Function UnionColumnsFor(item As WithItem, dialect As SqlDialect) As IEnumerable(Of String)
        For Each col In Me.NotKeyColumns
            Dim crit = col.AliasName
            ' SingleOrDefault throws if the query has two columns with equivalent aliases.
            Dim c = item.Columns.Where(Function(c1) c1.AliasName.EsEquivalente(crit)).SingleOrDefault
            If c IsNot Nothing Then
                Yield crit.EncorchetaSiToca(dialect)
            Else
                ' A query lacking the column gets a NULL placeholder under that name, so every
                ' UNION ALL branch keeps the same column count and order.
                Yield "NULL " & crit.EncorchetaSiToca(dialect)
            End If
        Next

    End Function
    Private Iterator Function AllColumns() As IEnumerable(Of Column)
        For Each c In Me.KeyColumns
            ' Each key is output as the coalesce of that key across all queries, so a full-join
            ' row keeps its key whichever query it came from.
            Yield New Column(Me.Encadena(Me.WithList.Items.Select(Function(item) item.Nombre), c).ToExpression, c)
        Next
        If Me.IsUnionAll Then
            For Each c In Me.NotKeyColumns
                Dim e1 = c.Name.EncorchetaSiToca.ToExpression.ToExpressionPropia()
                Dim a1 = New ColumnAlias(c)
                Yield New Column(e1, a1)
            Next
        Else
            For Each c In Me.NotKeyColumns
                Dim items = Me.WithList.Items.Where(Function(w) w.TieneColumna(c.AliasName))
                Dim nombres = items.Select(Function(w) w.Nombre)
                ' Only queries that have the column feed its coalesce. A column found in none,
                ' such as a calculated one that NotKeyColumns also holds, is skipped here and
                ' yielded from CalculateColumns below.
                If nombres.Count = 0 Then Continue For
                Yield New Column(Me.Encadena(nombres, c).ToExpression, c)
            Next
        End If
        If Me.CalculateColumns IsNot Nothing Then
            For Each c In Me.CalculateColumns.Items
                Yield c
            Next
        End If
    End Function
    Public Iterator Function CamposSelect(config As Config) As IEnumerable(Of String)
        If Not Me.IsUnionAll Then
            For Each c In Columns.Columns
                Yield c.Code(config)
            Next
        Else
            ' For UNION ALL the outer select just names the columns of derived table u.
            For Each c In Me.NotKeyColumns
                Yield c.AliasName.EncorchetaSiToca(config)
            Next
        End If
    End Function
    Public Iterator Function TablasUnionAll(config As Config) As IEnumerable(Of String)
        For Each item In WithList.Items
            Yield $"SELECT {String.Join(",", Me.UnionColumnsFor(item, config.ActualDialect))}{vbCrLf}FROM ({vbCrLf}{item.UnionStatement.Code(config).Tabulado}{vbCrLf}) {item.Nombre.EncorchetaSiToca(config)}"
        Next
    End Function

    Public Property Columns As ColumnsClause Implements CustomSelect.Columns
    Public Property CombineBy As ColumnNameList
    Private ReadOnly JoinOption As CombineJoinType?
    Private ReadOnly WithList As WithList
    Private ReadOnly CalculateColumns As ColumnList
    Friend ReadOnly WhereClause As WhereClause
    ''' <summary>
    ''' Cache behind NotKeyColumns; it stays Nothing until the first read.
    ''' </summary>
    Private _CamposNoClave As List(Of Column)

End Class
