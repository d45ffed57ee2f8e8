' Models one SELECT of the parsed query tree and renders it as text, either in its own form or as
' generated SQL. The constructors fill its clauses: columns, FROM, WHERE, GROUP BY, HAVING,
' QUALIFY, ORDER BY, a WITH list, a combined select or an inner query. For SQL over the database,
' Code hands over to SentenciaGenerada and SentenciaSQL, which nest statements in a fixed order: a
' common statement, then calculated columns, QUALIFY, TOP, ORDER BY and the TOP of THAT queries.
' The common statement comes from atomic queries, which group the select's indicator expressions
' by compatibility and are then full joined or cross joined; without indicators it is a
' dimensions-only select over the needed tables. Indicators, atomic queries, the alias dictionary
' and the join-path memo are computed on first use and then kept, so they reflect the tree as it
' was at that moment.
Imports Sydadex.Sql.Errores
Imports Sydadex.Sql.ExtensionesDeCrono

Partial Public Class SelectStm
    Inherits br
    Implements ICronoConsulta, IQueryInstruction

    'Cláusulas con info compartida
    Public Property IsSelectAll As Boolean Implements ICronoConsulta.IsSelectAll
        Get
            ' The value comes from the columns clause restriction, compared through EsEquivalente
            ' rather than by the plain equality that MostrarAusencias uses.
            Return ColumnsClause?.Restriction.EsEquivalente("ALL")
        End Get
        Set(value As Boolean)

        End Set
    End Property

    Public Property Checksnowflake As Boolean Implements ICronoConsulta.Checksnowflake
        Get
            ' True when the FROM clause carries a CheckSnowflake value; a select without FROM
            ' gives False through the null-conditional.
            Return FromClause?.CheckSnowflake IsNot Nothing
        End Get
        Set(value As Boolean)

        End Set
    End Property

    Public Property IsSelectDistinct As Boolean Implements ICronoConsulta.IsSelectDistinct
        Get
            ' Same derivation as IsSelectAll, compared against DISTINCT instead.
            Return ColumnsClause?.Restriction.EsEquivalente("DISTINCT")
        End Get
        Set(value As Boolean)

        End Set
    End Property
    Public Property IsTop As Boolean Implements ICronoConsulta.IsTop
        Get
            ' With no columns clause the null-conditional yields Nothing, so the comparison gives
            ' False.
            Return ColumnsClause?.Top IsNot Nothing
        End Get
        Set(value As Boolean)

        End Set
    End Property

    Public Property IsPercent As Boolean Implements ICronoConsulta.IsPercent
        Get
            ' Any link of the chain may be missing; GetValueOrDefault turns the resulting Nothing
            ' into False.
            Return (ColumnsClause?.Top?.TopArgument?.IsPercent).GetValueOrDefault
        End Get
        Set(value As Boolean)

        End Set
    End Property

    Public Property TopLimit As Integer Implements ICronoConsulta.TopLimit
        Get
            ' The IsTop guard keeps the chain from being read without a TOP, which then reports 0;
            ' once a TOP exists, its argument is read without a further check.
            If IsTop Then
                Return ColumnsClause.Top.TopArgument.Top
            Else
                Return 0
            End If
        End Get
        Set(value As Integer)

        End Set
    End Property
    Public ReadOnly Property DatabaseName As String
        Get
            ' Without a FROM, the name comes from the inner query, recursing through nested inner
            ' queries; with neither a FROM nor an inner query the result is Nothing.
            If FromClause Is Nothing Then
                Return SubSelectStm?.DatabaseName
            Else
                Return FromClause?.DatabaseName?.Name
            End If
        End Get
    End Property

    ''' <summary>
    ''' The inner query of the SELECT columns followed by a query form and of the SELECT WHERE form;
    ''' only constructors assign it.
    ''' </summary>
    Friend ReadOnly SubSelectStm As SelectStm

    Friend SelectPredicate As PredicateList   'PREDICADO CON SELECT SubSelectStm

    Friend FromClause As FromClause
    Friend ColumnsClause As ColumnsClause

    'Atributos de SuperSelect, hay que darles más cariño
    Friend WhereClause As WhereClause
    Friend ReadOnly GroupBy As GroupClause
    Friend ReadOnly Having As HavingClause
    Friend ReadOnly Qualify As QualifyClause
    Friend OrderBy As OrderByList
    Friend ReadOnly WithList As WithList
    Friend ReadOnly CustomSelect As CustomSelect

    ''' <summary>
    ''' Name given to the inner statement that SentenciaCalculada wraps and to the dimensions-only
    ''' statement, so an outer select can read from it under this name.
    ''' </summary>
    Friend Const NombreTablaQueryDatabase As String = "resultado"

    ''' <summary>
    ''' Memo for SePuedeLlegar: the first dictionary records every target already asked for from a
    ''' table, and the second records the subset that ExistsJoinsTo found reachable. Both are keyed
    ''' together and live as long as this instance.
    ''' </summary>
    Private dicCaminosBuscados As New Dictionary(Of ITable, List(Of ITable))
    Private dicCaminosValidos As New Dictionary(Of ITable, List(Of ITable))

    ''' <summary>
    ''' Gathers the filter predicates in one place. A combined select's WHERE takes precedence;
    ''' otherwise the own WHERE is used, unwrapping one level when its interior expression is itself
    ''' a PredicateList so that callers see the inner items. The result is Nothing when neither
    ''' exists.
    ''' </summary>
    Friend Function WhereStm() As PredicateList
        Return If(TryCast(CustomSelect, CombineStm)?.WhereClause?.PredicateList,
                  If(WhereClause Is Nothing, Nothing, If(TypeOf WhereClause.PredicateList?.ExpressionInterior Is PredicateList,
                  CType(WhereClause.PredicateList?.ExpressionInterior, PredicateList),
                  WhereClause.PredicateList)))
    End Function

    Public Function EsSelectAsterisco() As Boolean
        Return ActualColumnsClause IsNot Nothing AndAlso ActualColumnsClause.Asterisk
    End Function

    'NOMBRE CON EL QUE LE VOY A IDENTIFICAR EN EL CAMPO SOURCE DE LA TABLA MEMORIA, PARA PODER LUEGO FILTRAR POR EL CUANDO 
    ' LO NECESITE EN DBFROMMEMORY
    Public ReadOnly Property WithPrefix As String
        Get
            ' The union position is added first and the isin_ part after it. For the second item
            ' of a three-item union inside an IS IN predicate, IndexOf gives 1, so the result is
            ' isin_U2_. A union with a single item, or a parent that is no union, adds no U part.
            Dim prefijo = ""
            If TypeOf SelectStm.Padre Is UnionStatement Then
                With CType(SelectStm.Padre, UnionStatement)
                    If .SelectItems.Count > 1 Then
                        prefijo = $"U{ .SelectItems.ToList.IndexOf(SelectStm) + 1}_" & prefijo
                    End If
                End With
            End If
            If TengoAscendienteTipo(Of IsInQueryPredicate)() Then
                prefijo = $"isin_{prefijo}"
            End If
            Return prefijo
        End Get
    End Property

    ''' <summary>
    ''' Absences are shown for a database query whose restriction is exactly ALL; SentenciaComun
    ''' then cross joins the dimensions instead of full joining the atomic queries. FromClause is
    ''' read directly, so a FROM clause is expected.
    ''' </summary>
    Public Function MostrarAusencias() As Boolean
        Return FromClause.IsFromDatabase AndAlso ActualColumnsClause.Restriction = "ALL"
    End Function

    Public ReadOnly Property Columns As IEnumerable(Of Column)
        Get
            ' Gives an empty sequence rather than Nothing when no columns clause is in effect, so
            ' callers can enumerate without checks.
            Return ExtensionesDeEnumerable.EmptyIfNull(ActualColumnsClause?.Columns)
        End Get
    End Property

    Friend Sub New(withs As WithList, customSelect As CustomSelect)
        Me.CustomSelect = customSelect
        Me.WithList = withs
    End Sub
    Friend Sub New(withs As WithList, columns As ColumnsClause)
        Me.WithList = withs
        Me.ColumnsClause = columns
    End Sub
    Friend Sub New(withs As WithList, predicate As PredicateList, subconsulta As SelectStm)
        SubSelectStm = subconsulta
        SelectPredicate = predicate
        Me.WithList = withs
    End Sub
    Public ReadOnly Property IsSuperSelectWhere As Boolean
        Get
            Return SelectPredicate IsNot Nothing
        End Get
    End Property


    Friend Sub New(withs As WithList, columns As ColumnsClause, subconsulta As SelectStm)
        SubSelectStm = subconsulta
        ' A select over an inner query with no column list and no asterisk gets one column per
        ' inner column. Each is the inner alias, bracketed and parsed into an expression, selected
        ' again under the same alias. The passed clause is modified in place.
        If columns.ColumnList.IsNullOrEmpty And Not columns.Asterisk Then
            columns.ColumnList = New ColumnList(subconsulta.Columns.Select(Function(c) New With {c, .expr = CType(c.Alias.Encorcheta.ToExpression(Nothing), Expression)}) _
                          .Select(Function(a) New With {.enl = a, .a = New ColumnAlias(a.c.Alias)}) _
                          .Select(Function(a) New Column(a.enl.expr, a.a)).ToList)
        End If
        Me.ColumnsClause = columns
        Me.WithList = withs
    End Sub

    Friend ReadOnly Property ActualColumnsClause As ColumnsClause
        Get
            ' A direct columns clause wins over the combined select's columns.
            If ColumnsClause IsNot Nothing Then
                Return ColumnsClause
            ElseIf CustomSelect IsNot Nothing Then
                Return CustomSelect.Columns
            Else
                Return Nothing
            End If
        End Get
    End Property
    Dim DicColumns As StringDictionary(Of Column)


    Public Function FindColumn(aliasName As String) As Column
        ' The dictionary is built on the first call and kept afterwards. When aliases repeat, the
        ' first column keeps the entry.
        If DicColumns Is Nothing Then
            DicColumns = New StringDictionary(Of Column)
            For Each col In Columns.EmptyIfNull
                DicColumns.AddIfNotExists(col.AliasName, col)
            Next
        End If
        Return DicColumns.GetIfExists(aliasName)
    End Function

    Friend Sub New(withs As WithList, columns As ColumnsClause, FromStm As FromClause, Wherecluase As WhereClause, Groupby As GroupClause, Having As HavingClause, Qualify As QualifyClause, Orderby As OrderByList)
        Me.WithList = withs
        Me.ColumnsClause = columns
        Me.FromClause = FromStm
        Me.WhereClause = Wherecluase
        Me.GroupBy = Groupby
        Me.Having = Having
        Me.Qualify = Qualify
        Me.OrderBy = Orderby
    End Sub

    ''' <summary>
    ''' The parameterless form marks the select as a THAT query, which is the condition
    ''' SentenciaTopThat checks before applying the TOP.
    ''' </summary>
    Friend Sub New()
        EsThatQuery = True
    End Sub

    Private EsThatQuery As Boolean

    Friend ReadOnly Property HasCalculatedOrComputedColumns As Boolean
        Get
            Return Columns.Any(Function(c) c.IsCalculatedOrComputed)
        End Get
    End Property
    Friend ReadOnly Property NotCalculatedColumns As IEnumerable(Of Column)
        Get
            ' Materialized on each read, so every caller gets a new list of the columns that are
            ' not calculated.
            Return Columns.Where(Function(c) Not c.IsCalculated).ToList
        End Get
    End Property



    '########################
    '############################################################
    '######################### SENTENCIADOR ######################
    '############################################################
    '####################################

    Friend Function SentenciaCalculada(sdb As SentenciaSQL, config As Config) As SentenciaSQL
        Return Log("SentenciaCalculada", Function()
                                             ' Without calculated or computed columns there is
                                             ' nothing to wrap, and the input statement passes
                                             ' through unchanged.
                                             If Not HasCalculatedOrComputedColumns Then Return sdb
                                             ' The inner statement is named resultado so that the
                                             ' outer select's in-memory column expressions can
                                             ' read from it.
                                             sdb.Nombre = NombreTablaQueryDatabase
                                             Dim columnas = Columns.Select(Function(c) c.SelectSqlEnMemoria(config))
                                             Dim sentenciaExterior As New SentenciaSelect(columnas, sdb)
                                             If Having IsNot Nothing Then
                                                 ' HAVING items that are calculations, and not
                                                 ' QUALIFY predicates, can only be tested once the
                                                 ' calculated columns exist, so they become the outer
                                                 ' select's WHERE.
                                                 Dim indicadoresHaving = Having.Items _
                                                                             .Where(Function(i) i.EsCalculate And Not i.IsQualifyPredicate) _
                                                                             .ToList
                                                 sentenciaExterior.ClausulasWhere = New ClausulaWhere(indicadoresHaving.ConvertAll(Function(i) i.Code(config).SQL))
                                             End If
                                             ' The inner statement's WITH items are lifted,
                                             ' without duplicates, to the new outer statement.
                                             Return New SentenciaSQL(sdb.TodosLosWiths.Distinct, sentenciaExterior)
                                         End Function)
    End Function

    Friend Function Indicadores() As IEnumerable(Of Expression)
        ' Computed once per instance; later changes to the columns or to the WHERE are not seen.
        If _Indicadores Is Nothing Then
            Log("GetIndicadores", Sub()
                                      ' Indicators of the non-calculated columns come first, then
                                      ' those of the WHERE predicates. Union drops indicators
                                      ' already present, so one used in both places counts once.
                                      _Indicadores = NotCalculatedColumns.SelectMany(Function(c) c.Expression.Indicadores).ToList
                                      If WhereStm() IsNot Nothing Then
                                          _Indicadores = _Indicadores.
                                            Union(WhereStm().Items.SelectMany(Function(si) si.Indicadores).ToList)
                                      End If
                                  End Sub)
        End If
        Return _Indicadores
    End Function

    Private _Indicadores As IEnumerable(Of Expression)

    Private _AtomicQueries As List(Of AtomicQuery)
    Friend Function AtomicQueries() As IEnumerable(Of AtomicQuery)
        ' Indicators are grouped greedily in their order: each one joins the first existing atomic
        ' query that accepts it, or else opens a new one. With indicators A, B and C, where only B
        ' is compatible with A's query, the result is two queries: one holding A and B, and one
        ' holding C.
        If _AtomicQueries Is Nothing Then
            Log("AtomicQueries", Sub()
                                     _AtomicQueries = New List(Of AtomicQuery)
                                     For Each indicador In Indicadores()
                                         Dim t As AtomicQuery = _AtomicQueries.Where(Function(e) e.EsCompatible(indicador)).FirstOrDefault
                                         If t Is Nothing Then
                                             t = New AtomicQuery(indicador, Me)
                                             _AtomicQueries.Add(t)
                                         Else
                                             t.NuevaColumna(indicador)
                                         End If
                                         ' Each indicator keeps a back reference to the atomic
                                         ' query that answers it.
                                         indicador.AtomicQuery = t
                                     Next
                                 End Sub)
        End If
        Return _AtomicQueries
    End Function

    ''' <summary>
    ''' The diagrams the select is answered over, the one covering most tables first: the diagram of each atomic
    ''' query; without indicators (no atomic query), the diagram from each needed table over the needed tables
    ''' (SentenciaDeDimensiones takes the first unless the second covers as many tables).
    ''' </summary>
    Friend Function AtomicDiagrams() As IEnumerable(Of Diagram)
        Dim diagramas As IEnumerable(Of Diagram)
        If AtomicQueries.Any Then
            ' Atomic queries without a diagram are left out.
            diagramas = AtomicQueries.Select(Function(a) a.Diagram).Where(Function(d) d IsNot Nothing)
        Else
            Dim tablas = TablasNecesarias()
            diagramas = tablas.Distinct.Select(Function(t) t.CreateDiagram(tablas))
        End If
        Return diagramas.OrderByDescending(Function(d) d.AllTables.Count).ToList
    End Function

    Friend ReadOnly Property DimensionColumns As List(Of Column)
        Get
            Return NotCalculatedColumns.Where(Function(c) c.EsDimension).ToList
        End Get
    End Property

    ''' <summary>
    ''' False while SentenciasBasicas generates the atomic statements and True after it; an
    ''' exception during generation leaves it False.
    ''' </summary>
    Public Property YaCalculada As Boolean

    Private Function SentenciasBasicas(config As Config) As IEnumerable(Of SentenciaSQL)
        YaCalculada = False
        ' ToList forces every atomic statement to be generated before the flag is set back.
        Dim sentencias = AtomicQueries.Select(Function(e) e.SentenciaSQL(config)).ToList
        YaCalculada = True
        Return sentencias
    End Function

    Private Function SentenciaComun(config As Config) As SentenciaSQL
        Return Log("SentenciaComun", Function()
                                         ' The basic statements are generated even on the paths
                                         ' that do not use them, which also sets YaCalculada.
                                         Dim basicas = SentenciasBasicas(config)
                                         ' The path is chosen in this order. No atomic query gives
                                         ' a dimensions-only select. Showing absences cross joins
                                         ' the dimensions with the atomic queries. Several atomic
                                         ' queries are full joined. A single one is returned as it
                                         ' is.
                                         If AtomicQueries.Count = 0 Then
                                             Return SentenciaDeDimensiones(config)
                                         ElseIf MostrarAusencias() Then
                                             Return SentenciaCrossJoin(config, basicas)
                                         ElseIf AtomicQueries.Count > 1 Then
                                             Return SentenciaFullJoin(basicas, config)
                                         Else
                                             Return basicas.Single
                                         End If
                                     End Function)
    End Function

    Public Function HaySentenciaUnificadora() As Boolean
        ' True in the cases that send SentenciaComun to the full join or to the cross join, and
        ' also when there is no atomic query but absences are shown.
        Return AtomicQueries.Count > 1 Or MostrarAusencias()
    End Function

    Private Function SentenciaFullJoin(sentenciasBasicas As IEnumerable(Of SentenciaSQL), config As Config) As SentenciaSQL
        Dim d = config.ActualDialect
        ' The outer select lists each non-calculated column through its full-join expression,
        ' under its bracketed alias. It takes its FROM from ClausulaFromSentenciaFullJoin and
        ' applies the filters that need the joined measures.
        Dim full As New SentenciaSelect _
                With {
                .ClausulaSelect = New ClausulaSelect(NotCalculatedColumns.Select(Function(c) $"{c.SelectParaFullJoin(config)} AS {c.AliasEncorchetado(d)}")),
                .ClausulaFrom = ClausulaFromSentenciaFullJoin(config),
                .ClausulasWhere = New ClausulaWhere(ClausulasWhereEnComun(config).ToList)
            }
        ' With WITH support, the basic statements become WITH items referenced by name; otherwise
        ' no WITH list is passed and ClausulaFromSentenciaFullJoin inlines each statement.
        Return New SentenciaSQL(If(config.Dialect.AllowWith, sentenciasBasicas, New SentenciaSQL() {}), full)
    End Function

    Private Function ClausulaFromSentenciaFullJoin(config As Config) As ClausulaFrom
        Dim clausulasJoin As New List(Of ClausulaJoin)
        ' Sorted by number of dimension columns, largest first, so the base of the join carries
        ' the widest set of dimensions. OrderByDescending is stable, so ties keep the order of
        ' AtomicQueries.
        Dim acstodos = AtomicQueries.OrderByDescending(Function(e) e.ColumnasDimension.Count).ToList
        For Each ac In acstodos.Skip(1)
            ' The queries placed before this one, compared by reference, are the ones it may be
            ' matched against.
            Dim al = acstodos.TakeWhile(Function(ee) ee IsNot ac).ToList
            ' OnParaFullJoin may give Nothing for a column that has no partner; those columns are
            ' dropped.
            Dim columnsOn = (From c In ac.ColumnasDimension Select New KeyValuePair(Of Column, String)(c, c.OnParaFullJoin(ac, al, config))).
                                  Where(Function(a) a.Value IsNot Nothing).
                                  Select(Function(a) a.Value).
                                  ToList
            ' With several conditions, each is parenthesized before JoinAND combines them, so any
            ' OR inside a condition stays grouped.
            If columnsOn.Count > 1 Then columnsOn = columnsOn.Select(Function(c) $"({c})").ToList
            ' No shared dimension gives a CROSS JOIN; otherwise a LEFT JOIN, which keeps the rows
            ' of the earlier queries. Queries with 3, 2 and 0 dimension columns give the 3-column
            ' query as the base, a LEFT JOIN of the 2-column query on its matched columns, and a
            ' CROSS JOIN of the last one.
            Dim tipoJoin = CType(If(columnsOn.Count = 0, JoinType.CrossJoin, JoinType.LeftJoin), JoinType)
            If config.Dialect.AllowWith Then
                clausulasJoin.Add(New ClausulaJoin(tipoJoin, ac.Name, columnsOn.JoinAND))
            Else
                clausulasJoin.Add(New ClausulaJoin(tipoJoin, ac.SentenciaSQL(config), columnsOn.JoinAND))
            End If
        Next
        If config.Dialect.AllowWith Then
            Return New ClausulaFrom(acstodos.First.Name, clausulasJoin)
        Else
            Return New ClausulaFrom(acstodos.First.SentenciaSQL(config), clausulasJoin)
        End If
    End Function

    Private Function SentenciaCrossJoin(config As Config, input As IEnumerable(Of SentenciaSQL)) As SentenciaSQL
        ' The dimensions cross join becomes a statement named by the WITH prefix plus COMUN, for
        ' example isin_U2_COMUN, and it carries the basic statements as its WITH items.
        Dim tableName = SelectStm.WithPrefix & "COMUN"
        Dim montarInput As New SentenciaSQL(input, CrossJoinDimensiones(config)) With {.Nombre = tableName}
        ' Its ORDER BY is removed because it is now an inner statement.
        montarInput.SentenciaSelect.ClausulasOrderBy = Nothing
        ' The outer columns are read from the common statement, and ClausulaFromCrossJoin left
        ' joins the atomic queries to it.
        Dim columnsSelect = NotCalculatedColumns.Select(Function(c) c.SelectEnComun(tableName, config))
        Dim padreSelect As New SentenciaSelect(columnsSelect) With {.ClausulaFrom = ClausulaFromCrossJoin(tableName)}
        Dim clausulasWhere = ClausulasWhereEnComun(config).ToList
        ' The integer count works as the condition, so zero filters leave the WHERE unset.
        If clausulasWhere.Count Then padreSelect.ClausulasWhere = New ClausulaWhere(clausulasWhere)
        Return New SentenciaSQL({montarInput}, padreSelect)
    End Function

    Private Function ClausulaFromCrossJoin(tableName As String) As ClausulaFrom
        ' Only the select's dimension columns can join an atomic query to the common table.
        Dim aliasColumnas = DimensionColumns.Select(Function(c) c.AliasName).ToList
        Dim joinClauses As New List(Of String) From {tableName}
        For Each ac In AtomicQueries()
            ' An atomic query that carries the common table's own name is not joined to itself.
            If ac.Name <> tableName Then
                ' Each shared alias gets a null-safe equality, so a NULL dimension on both sides
                ' still matches. For alias Year, table COMUN and query Q1 the condition is
                ' (COMUN.Year=Q1.Year OR (COMUN.Year IS NULL AND Q1.Year IS NULL)), with the alias
                ' bracketed when EncorchetaSiToca requires it.
                Dim onclases = ac.ColumnasDimension.Where(Function(c) aliasColumnas.Contains(c.AliasName)) _
                                       .Select(Function(c) New With {c, .columnName = c.AliasName.EncorchetaSiToca}) _
                                       .Select(Function(a) New With {a, .column1 = $"{tableName}.{a.columnName}"}) _
                                       .Select(Function(a) New With {a, .column2 = $"{ac.Name}.{a.a.columnName}"}) _
                                       .Select(Function(a) $"({a.a.column1}={a.column2} OR ({a.a.column1} IS NULL AND {a.column2} IS NULL))")
                If onclases.Count = 0 Then
                    joinClauses.Add(StringUtils.Format("CROSS JOIN {0}", ac.Name))
                Else
                    joinClauses.Add(StringUtils.Format("LEFT JOIN {0} ON {1}", ac.Name, onclases.JoinAND))
                End If
            End If
        Next
        ' The FROM text is the table name followed by one join per line, separated by CR LF.
        Return New ClausulaFrom(String.Join(Chr(13) & Chr(10), joinClauses))
    End Function
    Friend Function SePuedeLlegar(desde As ITable, hasta As ITable) As Boolean
        ' Answers whether ExistsJoinsTo finds joins from desde to hasta, asking it at most once
        ' per pair. A missing target answers False and is not recorded.
        If hasta Is Nothing Then Return False
        ' Both memo dictionaries receive the key together, so the later lookup in
        ' dicCaminosValidos cannot miss.
        If Not dicCaminosBuscados.ContainsKey(desde) Then
            dicCaminosBuscados.Add(desde, New List(Of ITable))
            dicCaminosValidos.Add(desde, New List(Of ITable))
        End If
        ' On the first request for a pair, the pair is recorded as searched, and recorded as valid
        ' only when joins exist.
        If Not dicCaminosBuscados(desde).Contains(hasta) Then
            dicCaminosBuscados(desde).Add(hasta)
            Dim bExiste = desde.ExistsJoinsTo(hasta)
            If bExiste Then
                dicCaminosValidos(desde).Add(hasta)
            End If
            Return bExiste
        Else
            ' A repeated request is answered from the memo.
            Return dicCaminosValidos(desde).Contains(hasta)
        End If
    End Function


    Private Function SentenciaDeDimensiones(config As Config) As SentenciaSQL
        TablasNecesarias()
        Dim diagramas = AtomicDiagrams().ToList
        Dim diagrama = diagramas.FirstOrDefault
        ' Two diagrams covering the same number of tables leave no single best start, so the
        ' diagram of every needed table is cross joined; a unique largest diagram is used alone.
        ' Diagrams covering 4, 4 and 2 tables lead to the cross join, while 4 and 3 lead to the
        ' 4-table diagram alone.
        If diagramas.Count > 1 AndAlso
            diagramas(1).AllTables.Count = diagrama.AllTables.Count Then
            Return CrossJoinDimensiones(config)
        ElseIf diagrama IsNot Nothing Then
            Return SentenciaDeDimensiones(config, New Diagram() {CType(diagrama, Diagram)})
        Else
            ' When there is no diagram at all, the code also falls back to the cross join.
            Return CrossJoinDimensiones(config)
        End If
    End Function

    Private Function CrossJoinDimensiones(config As Config) As SentenciaSQL
        Dim tablas = TablasNecesarias()
        ' One diagram per needed table, each built over the full set of needed tables.
        Dim estrellators = tablas.Select(Function(t) t.CreateDiagram(tablas)).ToList
        Return SentenciaDeDimensiones(config, estrellators)
    End Function


    Private Function SentenciaDeDimensiones(config As Config, estrellators As IEnumerable(Of Diagram)) As SentenciaSQL
        ' Crossing unrelated tables is allowed unless the parse options forbid it, an unset option
        ' counting as allowed; a SELECT ALL allows it in every case.
        Dim ignorarNulos = ExtensionesDeNullables.ByDefaultTrue(config.Context?.ParseOptions?.AllowCrossJoins) Or IsSelectAll
        Dim tablas = TablasNecesarias()
        ' Diagrams are keyed by their start table so that the joins of each root can be found
        ' below.
        Dim diagramasDePartida = estrellators.ToDictionary(Function(e) e.Table)
        Dim cruces As New List(Of ITable)
        If estrellators.Count <> 1 Then
            ' With several diagrams, the roots are the needed tables that no diagram reaches as a
            ' non-start table. For tables A, B and C, where A's diagram reaches B, the roots are A
            ' and C, because A's joins already cover B. With one diagram, its start table is the
            ' only root.
            cruces.AddRange(tablas.Except(estrellators.SelectMany(Function(e) e.AllTables.Except({e.Table}))).ToList)
        Else
            cruces.Add(estrellators.Single.Table)
        End If
        Dim columnasDimension As List(Of Column) = NotCalculatedColumns.Where(Function(c) c.EsDimension).ToList
        Dim dimensionSelect As New SentenciaSelect(columnasDimension.ToList.ConvertAll(Function(s) s.Code(config).SQL))
        ' The first root starts the FROM. Each further root is added as a separate join, which
        ' throws CrossJoinException unless crossing is allowed, and is followed by the joins of
        ' its own diagram.
        If cruces.Any Then
            Dim fromDimensiones As New ClausulaFrom(cruces.First)
            For Each cruce In cruces
                If cruce IsNot cruces.First Then
                    If Not ignorarNulos Then Throw New CrossJoinException("Columnas incompatibles. Incluya un indicador compatible con estas dimensiones.")
                    fromDimensiones.ClausulasJoin.Add(New ClausulaJoin(cruce, config))
                End If
                fromDimensiones.ClausulasJoin.AddRange(diagramasDePartida(cruce).AllJoins.Select(Function(r) New ClausulaJoin(r, config)))
            Next
            dimensionSelect.ClausulaFrom = fromDimensiones
        End If
        'La cláusula WHERE
        Dim columnasWhere = columnasDimension.
                            Select(Function(c) New KeyValuePair(Of Column, String)(c, c.ClausulaWhereImplicita(config))).
                            Where(Function(a) Not String.IsNullOrEmpty(a.Value))
        ' The WHERE gathers three sources: the implicit filters of the dimension columns (empty
        ' ones skipped), each needed table's own WHERE with the SQL variables applied, and the
        ' query's WHERE.
        Dim clausulasWhere As List(Of String) = columnasWhere.Select(Function(a) a.Value).ToList
        clausulasWhere.AddRange(tablas.Where(Function(t) t.WhereClause IsNot Nothing).Select(Function(t) t.WhereClause.ApplyVariables(config.SqlVariables).ToSQL(config.ActualDialect)))
        If WhereStm() IsNot Nothing Then clausulasWhere.AddRange(WhereStm().SqlsWhere(config))
        dimensionSelect.ClausulasWhere = New ClausulaWhere(clausulasWhere)


        ' A single root is grouped by its non-constant dimension expressions, giving one row per
        ' combination. Several roots get DISTINCT instead, and no root gets neither.
        If cruces.Count = 1 Then
            '### JUSTIFICACION 20200920. Si hay varios estrellators, y no puedo hacer el crossjoin entre ellos, hay que aplicar el DISTINCT 
            '### porque lo más probable es que estemos mostrando ausencias
            dimensionSelect.ClausulaGroupBy = New ClausulaGroupBy(DimensionColumns.Where(Function(c) Not c.EsConstante _
                                                                                     ).Select(Function(c) c.Expression.Code(config).SQL).ToList)
        ElseIf cruces.Count Then
            dimensionSelect.ClausulaSelect.Modificador = "DISTINCT"
        End If
        ' Ordering uses each item's form without indicators, since this select has none.
        If OrderBy IsNot Nothing Then
            dimensionSelect.ClausulasOrderBy = New ClausulaOrderBy(OrderBy.Items.Select(Function(c) c.OrderSQLQuerySinIndicadores(config)))
        End If
        ' Named resultado, like the inner statement of SentenciaCalculada.
        Return New SentenciaSQL(NombreTablaQueryDatabase, dimensionSelect)
    End Function

    Private Function TablasNecesarias() As List(Of ITable)
        ' The needed tables are those of the dimension columns plus those of the WHERE, completed
        ' by AtomicQuery.AgregaTablasAdicionales. Duplicates are not removed here; AtomicDiagrams
        ' applies Distinct itself.
        Dim columnasDimension As List(Of Column) = NotCalculatedColumns.Where(Function(c) c.EsDimension).ToList
        'La cláusula FROM
        Dim tablas = columnasDimension.SelectMany(Function(c) c.Tablas).ToList
        If WhereStm() IsNot Nothing Then
            tablas.AddRange(WhereStm.Tablas)
        End If
        Return CType(AtomicQuery.AgregaTablasAdicionales(tablas), List(Of ITable))
    End Function

    Friend Function IsSelectWithoutFrom() As Boolean
        ' Describes a plain SELECT of values: no combined select, no inner query and no FROM.
        Return (CustomSelect Is Nothing And SubSelectStm Is Nothing) And FromClause Is Nothing
    End Function


#Region "Code Crono"
    Friend Overrides Function Code(config As Config) As SqlString
        ' Only a query over the database is generated; any other select is written as it is
        ' (SentenciaSQL wraps that text, so generating it here would call itself).
        If config.IsSql AndAlso IsFromDatabase Then Return SentenciaGenerada(config).SQL(config)
        Dim resultado As New Text.StringBuilder
        resultado.Append(WithList.Code(config))
        ' The branch order matters: the combined select comes first, then columns over an inner
        ' query, then the SQL SELECT WHERE form ahead of its own-form version, then the select
        ' without FROM. The WITH list written just above precedes whichever branch follows.
        If CustomSelect IsNot Nothing Then
            resultado.Append(CustomSelect.Code(config))
        ElseIf SubSelectStm IsNot Nothing And ColumnsClause IsNot Nothing Then
            resultado.Append($"SELECT ")
            resultado.AppendLine(ColumnsClause.Code(config).EnUnaLinea)
            resultado.Append(SubSelectStm.Code(config))
        ElseIf SubSelectStm IsNot Nothing And SelectPredicate IsNot Nothing AndAlso config.IsSql Then
            ' SELECT WHERE in SQL: the rows of the query that the predicates keep.
            resultado.AppendLine("SELECT *")
            ' The inner query is aliased a so that the predicates apply to its rows.
            resultado.AppendLine("FROM (")
            resultado.AppendLine(SubSelectStm.Code(config).ToString)
            resultado.Append($") a WHERE {SelectPredicate.Code(config).EnUnaLinea}")
        ElseIf SubSelectStm IsNot Nothing And SelectPredicate IsNot Nothing Then
            'Caso Select Where
            resultado.Append($"SELECT WHERE ")
            resultado.AppendLine(SelectPredicate.Code(config).EnUnaLinea)
            resultado.Append(SubSelectStm.Code(config))
        ElseIf FromClause Is Nothing Then
            ' RenreVo needs the ';' that closes it; SQL has it only where the statement ends.
            resultado.Append($"SELECT {ColumnsClause.Code(config).EnUnaLinea}{If(config.IsSql AndAlso Not TerminaSentencia(), "", ";")}")
        Else
            ' Otherwise the select is built as a SentenciaSelect from its clauses and rendered.
            Dim sentencia = SentenciaSelect(config)
            ' SentenciaSelect leaves the ORDER BY out of SQL (the database path adds it in SentenciaOrderBy); a
            ' query written in SQL keeps its own, except as the source of a DML statement.
            If config.IsSql AndAlso OrderBy IsNot Nothing AndAlso Not IsDmlSource() Then sentencia.ClausulasOrderBy = OrderBy.ClausulaOrderBy(config)
            resultado.Append(sentencia.Code(config))
        End If
        Return resultado.ToString
    End Function
#End Region 'Code Crono 


    Friend Function WithItemsFinales(config As Config) As IEnumerable(Of WithItem)
        ' For a database query, the WITH items of its subquery predicates come before its own, and
        ' null items are dropped. Otherwise the own items come first, followed by those the FROM
        ' clause contributes.
        If IsFromDatabase Then
            Dim tempWithList As New List(Of WithItem)
            tempWithList.AddRange(SubqueryPredicates.Select(Function(t) t.WithItem))
            tempWithList.AddRange(ExtensionesDeEnumerable.EmptyIfNull(WithList?.Items))
            Return tempWithList.SkipNulls
        Else
            Dim tempWithList = WithList.Items.ToList
            If FromClause IsNot Nothing Then
                tempWithList.AddRange(FromClause.WithItems(config))
            End If
            Return tempWithList
        End If
    End Function


    Friend Function SentenciaGenerada(config As Config) As SentenciaSQL
        Return Log("SentenciaGenerada", Function()
                                            ' A combined select that has its own select is
                                            ' generated through the overload taking that select
                                            ' and whether the union is UNION ALL; other selects go
                                            ' through SentenciaSQL.
                                            Dim union = TryCast(CustomSelect, CombineStm)
                                            Dim sentenciaBasica = If(union?.SelectStm Is Nothing, SentenciaSQL(config), SentenciaGenerada(union.SelectStm, union.UnionType = UnionType.ALL, config))
                                            If union IsNot Nothing Then 'UNION
                                                ' The statements of the union become WITH items.
                                                ' They replace the WITH list when the union's items
                                                ' are known and none of them reads the database, and
                                                ' they are appended to it otherwise.
                                                Dim tempWithList = CType(sentenciaBasica.Sentencia, SentenciaUnion).SelectList
                                                If union Is Nothing OrElse union.SelectItems IsNot Nothing AndAlso Not union.SelectItems.Any(Function(i) i.IsFromDatabase) Then
                                                    sentenciaBasica.With = tempWithList
                                                Else
                                                    sentenciaBasica.With.AddRange(tempWithList)
                                                End If
                                            End If

                                            Return sentenciaBasica
                                        End Function)
    End Function

#Region ""

    Private Function SentenciaConSubconsulta(config As Config) As SentenciaSelect
        'Caso selectWhere
        Dim columnas = ExtensionesDeEnumerable.EmptyIfNull(ColumnsClause?.Columns)

        ' A SELECT WHERE without columns filters the inner query's generated statement the way
        ' QUALIFY does, using the inner query's own columns clause.
        If columnas.IsEmpty And SelectPredicate IsNot Nothing Then
            Dim subconsultaSQL = SubSelectStm.SentenciaGenerada(config)
            Return SentenciaSelectQualify(subconsultaSQL, SubSelectStm.ColumnsClause, SelectPredicate, config)
        Else
            Dim subconsultaSQL = SubSelectStm.SentenciaGenerada(config)
            ' Otherwise the inner statement is aliased a and wrapped in a select of the listed
            ' columns, or of * when there are none or the clause is an asterisk.
            subconsultaSQL.Nombre = "a"
            Dim listaColumnas As New List(Of String)
            listaColumnas.AddRange(columnas.Select(Function(col) col.Code(config).SQL))
            If columnas.IsEmpty Or EsSelectAsterisco() Then
                listaColumnas.Add("*")
            End If
            Dim listaGroupBy = (From c In columnas
                                Where c.IncluirEnGroupBy()).ToList
            ' The GROUP BY holds the columns marked for it and is dropped when every column is
            ' marked. With 3 columns of which 2 are marked, those 2 are grouped; with 3 of 3 there
            ' is no GROUP BY.
            If listaGroupBy.Count = columnas.Count Then listaGroupBy.Clear()
            Dim gruposSQL = listaGroupBy.Select(Function(col) col.Expression.Code(config).SQL)
            Return New SentenciaSelect(listaColumnas, subconsultaSQL) With {
                .ClausulaGroupBy = New ClausulaGroupBy(gruposSQL),
                .ClausulasWhere = New ClausulaWhere(SelectPredicate)}
        End If

    End Function

    Friend Function SentenciaSelectInto(tableName As String, config As Config) As String
        ' The INTO target is set on the outer select, found either at the top of the generated
        ' statement or one level down inside a nested SentenciaSQL. Any other shape throws
        ' NotImplementedException.
        Dim generada = SentenciaGenerada(config.Clone)
        Dim sentencia As SentenciaSelect
        If TypeOf generada.Sentencia Is SentenciaSelect Then
            sentencia = CType(generada.Sentencia, SentenciaSelect)
        ElseIf TypeOf generada.Sentencia Is SentenciaSQL Then
            sentencia = CType(CType(generada.Sentencia, SentenciaSQL).Sentencia, SentenciaSelect)
        Else
            Throw New NotImplementedException
        End If
        sentencia.ClausulaInto = tableName
        ' Rendering happens after INTO is set, so the text includes it.
        Return generada.SQL(config)
    End Function

    Private Function SentenciaBundle(input As SentenciaSQL, config As Config) As SentenciaSQL
        ' Without any bundled column the input passes through unchanged.
        If Not Columns.EmptyIfNull.Any(Function(i) i.Bundle IsNot Nothing) Then
            Return input
        End If
        ' The input becomes an inner statement aliased a.
        input.Nombre = "a"
        Dim listaColumnas As New List(Of String)
        Dim listaGroupBy As New List(Of String)
        For Each col In Columns
            Dim colBundle = col.ActualBundle
            ' Calculated bundles are left for SentenciaCalculatedBundle. The others are selected
            ' unless marked Remove, and are grouped by alias when IncludeInGroupBy is set.
            If Not colBundle.Calculated Then
                Dim alias1 = col.AliasEncorchetado(config)
                If Not colBundle.Remove Then listaColumnas.Add(colBundle.SelectCode(col, config))
                If colBundle.IncludeInGroupBy Then listaGroupBy.Add(alias1)
            End If

        Next
        Dim sentenciaAlta As New SentenciaSelect(listaColumnas, input) With {.ClausulaGroupBy = New ClausulaGroupBy(listaGroupBy)}

        ' The outer select exposes aliases, so UseColumnsAliasToOrderBy makes SentenciaOrderBy
        ' order by alias; the calculated bundles are then added on top.
        Dim sentencia As New SentenciaSQL(input.TodosLosWiths.ToList, sentenciaAlta) With {.UseColumnsAliasToOrderBy = True}
        Return SentenciaCalculatedBundle(sentencia, config)
    End Function
    Private Function SentenciaCalculatedBundle(input As SentenciaSQL, config As Config) As SentenciaSQL
        ' A second layer is added only when some column's bundle is calculated; otherwise the
        ' grouped statement is returned as it is.
        If Not Columns.Any(Function(i) i.ActualBundle.Calculated) Then
            Return input
        End If
        input.Nombre = "a"
        Dim listaColumnas As New List(Of String)

        For Each col In Columns
            Dim colBundle = col.ActualBundle
            ' Calculated bundles are computed over the grouped layer aliased a, while other
            ' columns are carried by alias unless marked Remove.
            If colBundle.Calculated Then
                listaColumnas.Add(colBundle.SelectCode(col, config))
            ElseIf Not colBundle.Remove Then
                Dim alias1 = col.AliasEncorchetado(config)
                listaColumnas.Add(alias1)
            End If

        Next
        Dim sentencia As New SentenciaSQL(input.TodosLosWiths.ToList, New SentenciaSelect(listaColumnas, input)) With {.UseColumnsAliasToOrderBy = True}
        Return sentencia
    End Function


    Private Function SentenciaOrderBy(input As SentenciaSQL, config As Config) As SentenciaSQL
        ' Applies only when the query has an ORDER BY, the input ends in a select, and the query
        ' is not the source of a DML statement; otherwise the input is returned untouched.
        If OrderBy IsNot Nothing Then
            If input.SentenciaSelect IsNot Nothing Then
                If Not IsDmlSource() Then
                    Dim texto As IEnumerable(Of String)
                    ' When the outer select exposes aliases, as the bundle, QUALIFY and TOP
                    ' wrappers set, items are written by column alias; otherwise they use their
                    ' own code. Items coded to empty text are dropped.
                    If input.UseColumnsAliasToOrderBy Then
                        texto = (From o In OrderBy.Items Select New KeyValuePair(Of OrderItem, String)(o, o.CodeColumnAlias(config).SQL)).Where(Function(a) a.Value <> String.Empty).Select(Function(a) a.Value).ToList
                    Else
                        texto = (From o In OrderBy.Items Select New KeyValuePair(Of OrderItem, String)(o, o.Code(config).SQL)).Where(Function(a) a.Value <> String.Empty).Select(Function(a) a.Value).ToList
                    End If

                    ' Replaces whatever ORDER BY the outer select had.
                    input.SentenciaSelect.ClausulasOrderBy = New ClausulaOrderBy(texto)
                End If

            End If

        End If

        Return input
    End Function

#End Region '
    Private Function IsDmlSource() As Boolean
        ' True when the grandparent node is a Source; the null-conditional gives False when there
        ' is no parent.
        Return TypeOf Padre?.Padre Is Source
    End Function

    ''' <summary>
    ''' False for a subquery, a WITH or COMBINE item, the query of an IN or EXISTS, and the source of an
    ''' INSERT (which writes its own ';').
    ''' </summary>
    Private Function TerminaSentencia() As Boolean
        Return Not (TypeOf Padre Is SubqueryValue OrElse TypeOf Padre?.Padre Is SubqueryResultSet OrElse TypeOf Padre?.Padre Is WithItem OrElse
            TypeOf Padre?.Padre Is Predicate OrElse TypeOf Padre?.Padre Is InsertValues)
    End Function


    Private Function Top() As TopStm
        Return ColumnsClause?.Top
    End Function
    Private Function TopOver() As OverWindowClause
        Return Top()?.Over
    End Function


    Private Function SentenciaQualify(allRows As SentenciaSQL, config As Config) As SentenciaSQL
        ' With no QUALIFY predicates, whether own or moved from HAVING, the rows pass through.
        If QualifyPredicates() Is Nothing Then Return allRows
        Dim sentenciaFinal = SentenciaSelectQualify(allRows, ColumnsClause, QualifyPredicates(), config)
        ' The result exposes column aliases, so a later ORDER BY is written by alias.
        Return New SentenciaSQL(allRows.TodosLosWiths.ToList, sentenciaFinal) With {.UseColumnsAliasToOrderBy = True}
    End Function

    Private Function SentenciaSelectQualify(allRows As SentenciaSQL, columns As ColumnsClause, predicate As PredicateList, config As Config) As SentenciaSelect
        ' Window functions cannot be tested in the WHERE of the same select, so predicates with
        ' OVER take the path that first computes them as a column.
        If predicate.Items.Any(Function(f) f.ContainsOverFunction) Then
            Return SentenciaQualifyWithOver(allRows, columns, predicate, config)
        Else
            Return SentenciaQualifyWitWhere(allRows, predicate)
        End If
    End Function

    Private Function SentenciaQualifyWitWhere(allRows As SentenciaSQL, predicates As PredicateList) As SentenciaSelect
        ' Without OVER, the predicates filter the rows of the inner statement aliased a.
        allRows.Nombre = "a"
        Return New SentenciaSelect({"*"}, allRows, predicates)
    End Function
    Private Function SentenciaQualifyWithOver(allRows As SentenciaSQL, columnsClause As ColumnsClause, predicates As PredicateList, config As Config) As SentenciaSelect
        Dim qualifyPredicate As String = predicates.Code(config)
        Dim d = config.ActualDialect
        ' The predicate is evaluated over the candidates, which only have the columns' aliases: an expression of
        ' a selected column is read by its alias (ORDER BY SUM(s.Amount) becomes ORDER BY Sold).
        For Each col In columnsClause.Columns.Select(Function(c) New With {.Codigo = CStr(c.Expression.Code(config)), .Alias = c.AliasEncorchetado(d)}).
                                              Where(Function(x) Not String.IsNullOrEmpty(x.Codigo) AndAlso x.Codigo <> x.Alias).
                                              OrderByDescending(Function(x) x.Codigo.Length).ToList
            ' Longer expressions are replaced first, so an expression containing a shorter one is
            ' rewritten whole before the shorter one can change part of it.
            qualifyPredicate = ReemplazaExpresion(qualifyPredicate, col.Codigo, col.Alias)
        Next
        ' Three levels are built. The rows become allCandidates. allRowsQualified adds a CASE
        ' column named qualified that is YES when the predicate holds. The outer select of the
        ' original aliases keeps the rows where qualified='YES'.
        allRows.Nombre = "allCandidates"
        Dim allRowsQualified As New SentenciaSQL("allRowsQualified")
        Dim columnasSelect = columnsClause.Columns.Select(Function(c) c.AliasEncorchetado(d)).ToList
        Const qualified As String = "qualified"
        ' Union keeps the column list free of duplicates and puts the CASE column last.
        Dim qualifyColumnsSelect = columnasSelect.Union({$"CASE WHEN {qualifyPredicate} THEN 'YES' END {qualified}"}).ToList
        allRowsQualified.Sentencia = New SentenciaSelect(qualifyColumnsSelect, allRows)
        Dim qualifyClauseWhere As New ClausulaWhere({$"{qualified}='YES'"})
        Return New SentenciaSelect(columnasSelect, allRowsQualified, qualifyClauseWhere)
    End Function


    Private Function SentenciaTopOver(allRows As SentenciaSQL, config As Config) As SentenciaSQL
        Dim d = config.ActualDialect
        Dim ta = Top()?.TopArgument
        ' Without a TOP, the rows pass through.
        If Top() Is Nothing Then Return allRows
        ' A TOP marked IsAnsiValid goes straight onto the outer select: as a TOP modifier where
        ' the dialect has one, and as LIMIT otherwise.
        If Top().IsAnsiValid Then
            If d.AllowTop Then
                allRows.SentenciaSelect.ClausulaSelect.Modificador = Top().SQL(d)
            Else
                allRows.SentenciaSelect.Limit = Top()?.SQL(d)
            End If
            Return allRows
        End If
        ' DUPLICATE works on the partitions of the OVER clause, so without OVER it is rejected.
        If ta.TopType = TopType.Duplicate And TopOver() Is Nothing Then Throw New NotImplementedException("La sentencia SELECT DUPLICATE requiere la clausula OVER()")
        Dim tipoTop = ta.TopType
        ' Any other TOP numbers or counts the rows in a middle statement named allRowsNumbered,
        ' and an outer select filters them.
        allRows.Nombre = "allRows"
        Dim allRowsNumbered As New SentenciaSQL("allRowsNumbered")
        Const rowNumberColumn = "rownumber"
        Const rowsCount = "rowsCount"
        Dim columnasSelect = Me.ColumnsClause.Columns.Select(Function(c) c.AliasEncorchetado(d)).ToList
        If columnasSelect.Count = 0 Then columnasSelect = allRows.SQL(config).ToCronoConsulta.TryGetColumnNames(config).EmptyIfNull.Select(Function(nombre) Encorcheta(nombre, d)).ToList 'Caso select * from s Top x
        'Caso especial numberRowColumn--> Hay que poner List vuelve loco al Transpiler
        Dim numberRowColumn = columnasSelect.ToList
        ' TOP numbers the rows per OVER window and adds a per-partition count for PERCENT.
        ' DUPLICATE ONLY numbers the rows, and plain DUPLICATE counts the rows of each partition.
        ' The window columns go only to the middle list; columnasSelect keeps the original columns
        ' for the outer select.
        If tipoTop = TopType.Top Then
            numberRowColumn.Add($"ROW_NUMBER() {TopOver().SQL(d)} {rowNumberColumn}")
            If ta.IsPercent Then
                numberRowColumn.Add($"COUNT(*) OVER ({TopOver().PartitionCode(config)}) {rowsCount}")
            End If
        ElseIf tipoTop = TopType.Duplicate Then
            If ta.IsOnly Then
                numberRowColumn.Add($"ROW_NUMBER() {TopOver().SQL(d)} {rowNumberColumn}")
            Else
                numberRowColumn.Add($"COUNT(*) OVER ({TopOver().PartitionCode(config)}) {rowsCount}")
            End If
        Else
            Throw New NotImplementedException
        End If
        allRowsNumbered.Sentencia = New SentenciaSelect(numberRowColumn, allRows)
        Dim topQualify As String
        ' DUPLICATE keeps the rows whose partition has more than one row; DUPLICATE ONLY keeps all
        ' but the first row of each partition.
        If tipoTop = TopType.Duplicate And Not ta.IsOnly Then
            topQualify = $"{rowsCount}<>1"
        ElseIf tipoTop = TopType.Duplicate And ta.IsOnly Then
            topQualify = $"{rowNumberColumn}>1"
        ElseIf ta.IsPercent Then
            topQualify = $"{rowNumberColumn}<=ceiling({rowsCount}*{Me.ColumnsClause.Top.TopArgument.Top}/100.0)"
        ElseIf Me.ColumnsClause.Top.TopArgument.Top = 1 Then
            topQualify = $"{rowNumberColumn}={Me.ColumnsClause.Top.TopArgument.Skip + 1}"
        ElseIf Me.ColumnsClause.Top.TopArgument.Skip = 0 Then
            topQualify = $"{rowNumberColumn}<={Me.ColumnsClause.Top.TopArgument.Top}"
        Else
            topQualify = $"{rowNumberColumn} BETWEEN {Me.ColumnsClause.Top.TopArgument.Skip + 1} and {Me.ColumnsClause.Top.TopArgument.Skip + Me.ColumnsClause.Top.TopArgument.Top}"
        End If
        Dim qualifyClauseWhere As New ClausulaWhere({topQualify})
        Dim selectTop As New SentenciaSelect(columnasSelect, allRowsNumbered, qualifyClauseWhere)
        ' An ORDER BY on this result is later written by alias.
        Return New SentenciaSQL(allRows.TodosLosWiths.ToList, selectTop) With {.UseColumnsAliasToOrderBy = True}
    End Function


    Friend Sub IniRemotes(config As Config)
        ' Nothing is marked without remote joins. Since Joins is empty without a FROM, FromClause
        ' is read only when a FROM exists; then every used column of each remote table records
        ' that table as its RemoteTable.
        If RemoteJoins().Count = 0 Then Exit Sub
        For Each qt In Me.FromClause.Tables.Where(Function(t) t.IsRemoteTable)
            For Each cn In qt.UsedColumns
                cn.RemoteTable = qt
            Next
        Next
    End Sub

    Friend Function SentenciaSelect(config As Config) As SentenciaSelect
        ' Builds the select from its clauses in the own output form. It needs a FROM clause and an
        ' effective columns clause.
        Dim sentencia As New SentenciaSelect
        sentencia.ClausulaSelect = ActualColumnsClause.ClausulaSelect(config)
        sentencia.ClausulaFrom = Me.FromClause.ClausulaFromRenreVo(config)
        sentencia.CheckSnowflake = Me.FromClause.CheckSnowflake
        sentencia.ClausulasWhere = ClausulaWhere(config)
        sentencia.ClausulaGroupBy = GroupBy?.ClausulaGroupBy(config)
        sentencia.ClausulasHaving = Having?.ClausulaHaving(config)
        ' QUALIFY is written only for RenreVo output.
        If config.IsRenreVo Then
            sentencia.ClausulasQualify = Qualify?.ClausulaQualify(config)
        End If

        ' ORDER BY is kept out of SQL here. For SQL dialects that allow LIMIT, the TOP becomes a
        ' LIMIT.
        If OrderBy IsNot Nothing And Not config.IsSql Then sentencia.ClausulasOrderBy = OrderBy.ClausulaOrderBy(config)
        If ActualColumnsClause?.Top IsNot Nothing And config.IsSql And config.Dialect.AllowLimit Then sentencia.Limit = ActualColumnsClause.Top.Code(config)
        ' In SQL, calculated or computed columns need a wrapping select over the base select:
        ' calculated ones by their code, the others by bracketed alias.
        If config.IsSql AndAlso HasCalculatedOrComputedColumns Then
            Dim listaColumnas As New List(Of String)
            For Each c In Columns
                If c.IsCalculatedOrComputed Then
                    listaColumnas.Add(c.Code(config))
                Else
                    listaColumnas.Add(c.Alias.EncorchetaSiToca(config))
                End If
            Next
            Dim subquery As New SentenciaSQL("a", sentencia)
            Dim sentenciaAlta As New SentenciaSelect(listaColumnas, sentencia)
            Return sentenciaAlta
        End If
        Return sentencia
    End Function

    Private Function ClausulaWhere(config As Config) As ClausulaWhere
        ' AND applies unless the WHERE decides otherwise below.
        Dim tiposFiltro = TiposUnionFiltros.AND
        Dim clausulas As New List(Of String)
        ' The FROM clause's predicates come first.
        If Me.FromClause IsNot Nothing Then clausulas.AddRange(Me.FromClause.PredicatesCode(config))
        If WhereClause IsNot Nothing Then
            Dim comandosWhere = WhereStm().Items.Select(Function(i) i.Code(config).SQL).SkipNulls.ToList
            ' An OR-combined WHERE mixed with FROM predicates becomes one parenthesized OR group,
            ' one item per line, so the whole stays AND-combined: a.id=b.id with WHERE x=1 OR y=2
            ' gives a.id=b.id AND (x=1 OR y=2). Without FROM predicates, the items are added flat
            ' and the WHERE's combining type applies to the whole clause.
            If WhereStm().TipoUnion = TiposUnionFiltros.OR And clausulas.Any And comandosWhere.Any Then
                clausulas.Add($"({Chr(13) & Chr(10)}{String.Join($"{Chr(13) & Chr(10)}OR ", comandosWhere).Tabulado})")
            Else
                clausulas.AddRange(comandosWhere)
                tiposFiltro = WhereStm().TipoUnion
            End If

        End If
        Return New ClausulaWhere(clausulas, tiposFiltro)
    End Function
    Private Function QualifyPredicates() As PredicateList
        ' Collects the QUALIFY predicates of this select, including those written in HAVING.
        Dim havingList = Me.Having?.PredicateList
        Dim whereq = Me.Qualify?.PredicateList
        'PRIMERO EXTAIGO LOS PREDICADOS HAVING PARA QUALIFY
        Dim predicatesFromHaving = ExtensionesDeEnumerable.EmptyIfNull(havingList?.Items).Where(Function(p) p.IsQualifyPredicate()).ToList
        ' With no such HAVING predicates, the QUALIFY list is returned as it is, which may be
        ' Nothing.
        If predicatesFromHaving.IsEmpty Then Return whereq
        'HAVIA HAVING PARA QUALIFY
        If whereq Is Nothing Then
            ' With only HAVING predicates, they keep the HAVING list's combining type. With both,
            ' the HAVING predicates come first, followed by the QUALIFY items, in a new list.
            Return New PredicateList(predicatesFromHaving) With {.TipoUnion = havingList.TipoUnion}
        Else
            predicatesFromHaving.AddRange(whereq.Items)
            Return New PredicateList(predicatesFromHaving)
        End If
    End Function
    Friend Function SentenciaSQL(config As Config) As SentenciaSQL
        ' Each step of the chain returns its input when its clause is absent, so a plain query
        ' passes through all of them unchanged.
        If IsFromDatabase Then
            ' The order of steps is common statement, then calculated columns, then TOP.
            ' Queries not over the database are wrapped as raw SQL of their own code.
            ' The ORDER BY of the query goes on the outermost select (SentenciaOrderBy was called nowhere: the
            ' generated SQL lost the query's order).
            ' SentenciaQualify and SentenciaTopOver were called nowhere either (QUALIFY and TOP were lost):
            ' common -> calculated -> qualify -> top -> order -> TOP ... THAT.
            Return SentenciaTopThat(SentenciaOrderBy(SentenciaTopOver(SentenciaQualify(SentenciaCalculada(SentenciaComun(config), config), config), config), config), config)
        Else
            Return New SentenciaSQL(New AnySql(Code(config)))
        End If
    End Function

    Private Function SentenciaTopThat(input As SentenciaSQL, config As Config) As SentenciaSQL

        Dim d = config.ActualDialect
        ' Applies only to selects built as THAT queries with a TOP. The TOP goes on the outer
        ' select with the ORDER BY written through OrderSQL, so an ORDER BY must exist.
        If EsThatQuery And Top() IsNot Nothing Then
            input.SentenciaSelect.ClausulaSelect.Modificador = Top().SQL(d)
            input.SentenciaSelect.ClausulasOrderBy = New ClausulaOrderBy(OrderBy.Items.Select(Function(o) o.OrderSQL))
        End If
        Return input
    End Function

    ''' <summary>
    ''' The predicates of this select that read a subquery (IN, IS IN, THAT), in tree order.
    ''' </summary>
    Friend Function SubqueryPredicates() As IEnumerable(Of Predicate)
        Return DescendientesTipo(Of Predicate).
            Where(Function(p) (TypeOf p Is InQueryPredicate OrElse TypeOf p Is IsInQueryPredicate OrElse TypeOf p Is ThatPredicate) AndAlso p.SelectStm Is Me).ToList
    End Function

    Friend Function SuperSelect() As SelectStm
        ' Climbs PadreSalto through enclosing selects to the outermost one; any other kind of
        ' parent throws NotImplementedException.
        If PadreSalto Is Nothing Then Return Me
        If TypeOf PadreSalto Is SelectStm Then Return CType(PadreSalto, SelectStm).SuperSelect
        Throw New NotImplementedException
    End Function

    Friend ReadOnly Property IsFromDatabase As Boolean
        Get
            ' Requires a FROM clause that reads from the database.
            Return FromClause IsNot Nothing AndAlso FromClause.IsFromDatabase
        End Get
    End Property

#Region "ICronoConsulta"
    Private Property OrderBy1 As IEnumerable(Of ICronoOrderItem) Implements ICronoConsulta.OrderBy
        Get
            ' Nothing without an ORDER BY; otherwise a new list of its items as ICronoOrderItem.
            If OrderBy Is Nothing Then Return Nothing
            Return OrderBy.Items.Select(Function(o) CType(o, ICronoOrderItem)).ToList
        End Get
        Set(value As IEnumerable(Of ICronoOrderItem))
            Throw New NotImplementedException
        End Set
    End Property

    Private Property Columns1 As IEnumerable(Of ICronoColumn) Implements ICronoConsulta.Columns
        Get
            ' Here the combined select's columns take precedence, unlike Columns, which prefers a
            ' direct columns clause.
            If Me.CustomSelect Is Nothing Then
                Return Me.Columns
            Else
                Return Me.CustomSelect.Columns.Columns
            End If
        End Get
        Set(value As IEnumerable(Of ICronoColumn))
            Throw New NotImplementedException
        End Set
    End Property

    Public Function RenreVo() As String Implements ICronoConsulta.RenreVo
        ' Renders with a new configuration set to the RenreVo output type.
        Dim configuracion As New Config With {.OutputType = CodeType.RenreVo}
        Return Code(configuracion)
    End Function

    Public Property Predicates As IExpression Implements ICronoConsulta.Predicates
        Get
            Return WhereClause?.PredicateList
        End Get
        Set(value As IExpression)
            Throw New NotImplementedException
        End Set
    End Property

#End Region 'ICronoQuery

    Public Property Name As String Implements ICronoConsulta.Name
        Get
            ' Reads the name tag of the nearest SqlStm ancestor, giving Nothing when that ancestor
            ' has no tag; such an ancestor is expected.
            Dim sl = Me.AscendienteTipo(Of SqlStm)()
            If sl.Tag IsNot Nothing Then Return CStr(sl.Tag.Get("name"))
            Return Nothing
        End Get
        Set(value As String)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Function PrimaryKeyColumns() As List(Of Column)
        ' Columns without a definition, or whose definition is not a primary key, are left out.
        Return Columns.Select(Function(column) New With {column, .def = column.ColumnDefinition}) _
                      .Where(Function(a) If(a.def?.IsPK(), False)) _
                      .Select(Function(a) a.column).ToList
    End Function


    Friend Overrides Function Subexpresiones() As IEnumerable(Of Expression)
        Throw New NotImplementedException()
    End Function

    Public Overrides Property Catalog As ICatalog Implements ICronoConsulta.Catalog
        Get
            Return FromClause?.Catalog
        End Get
        Set(value As ICatalog)
            ' Setting a catalog requires a FROM clause, and it also replaces TranspileContext with
            ' a new SharedContext built for that catalog.
            If FromClause Is Nothing Then
                Throw New NotImplementedException
            Else
                FromClause.Catalog = value
                TranspileContext = New SharedContext(value)
            End If
        End Set
    End Property

    Public Overrides Function Value() As Object
        Return Me
    End Function

    Friend Overrides Function Evaluate(config As Config) As Object
        Return config.EvaluateQuery(Me)
    End Function

    Public ReadOnly Property FirstTableAliasName As String
        Get
            ' Expects a FROM clause with at least one table.
            Return FromClause.Tables.First.TableAlias
        End Get
    End Property

    Friend ReadOnly Property Joins As IEnumerable(Of QueryJoin)
        Get
            Return ExtensionesDeEnumerable.EmptyIfNull(FromClause?.Joins())
        End Get
    End Property

    Friend ReadOnly Property RemoteJoins As IEnumerable(Of QueryJoin)
        Get
            Return Joins().Where(Function(j) j.IsRemote)
        End Get
    End Property
    ''' <summary>
    ''' Lista de referenciadores a columnas de esta query, no de subconsultas
    ''' </summary>
    Friend ReadOnly Property ReferencedColumns As IEnumerable(Of ColumnName)
        Get
            Dim x As New List(Of ColumnName)
            ' Names are collected from the columns, from the ON clauses of non-remote joins and
            ' from the WHERE. Only names of exactly two parts are kept, so t.Amount stays while
            ' Amount and db.t.Amount are dropped.
            x.AddRange(Columns.SelectMany(Function(c) c.DescendientesTipo(Of ColumnName)))
            Dim clausulasOnList = Joins.Where(Function(j) Not j.IsRemote).Select(Function(j) j.OnClause).SkipNulls.ToList
            x.AddRange(clausulasOnList.SelectMany(Function(c) c.ReferencedColumns))
            If WhereClause IsNot Nothing Then
                x.AddRange(WhereClause.DescendientesTipo(Of ColumnName))
            End If
            Return x.Where(Function(i) i.Partes.Count = 2)
        End Get
    End Property

    Friend Iterator Function ClausulasWhereEnComun(config As Config) As IEnumerable(Of String)
        ' These filters apply after the atomic queries are joined: WHERE predicates that involve
        ' indicators, and HAVING items that are not calculations, since calculated ones go to the
        ' outer WHERE of SentenciaCalculada. Both kinds are read through SelectStm.
        If SelectStm.WhereStm() IsNot Nothing Then
            For Each p In SelectStm.WhereStm().Items
                If p.TieneIndicadores Then
                    Yield FiltroSobreConsultasAtomicas(p, config)
                End If
            Next
        End If
        If SelectStm.Having IsNot Nothing Then
            For Each p In SelectStm.Having.Items
                If Not p.EsCalculate() Then
                    Yield FiltroSobreConsultasAtomicas(p, config)
                End If
            Next
        End If

    End Function

    ''' <summary>
    ''' A filter over measures as the joined result sees it: each measure column's aggregate is read from its
    ''' atomic query (SUM(s.Amount)>10 becomes Q1.Sold>10). An aggregate that is no measure column of the select
    ''' stays written over the base tables (not valid after the join: the indicators of filters would need their
    ''' own aliases in the atomic queries).
    ''' </summary>
    Private Shared Function ReemplazaExpresion(texto As String, codigo As String, reemplazo As String) As String
        ' Whole occurrences only: not inside a longer name (x in MAX(, a.x in b.a.x).
        Return Text.RegularExpressions.Regex.Replace(texto, "(?<![\w.\[@#$])" & Text.RegularExpressions.Regex.Escape(codigo) & "(?![\w\]$#@])", reemplazo.Replace("$", "$$"))
    End Function

    Private Function FiltroSobreConsultasAtomicas(p As Expression, config As Config) As String
        Dim sql As String = CStr(p.Code(config))
        Dim d = config.ActualDialect
        ' The substitutions cover the indicator columns of every atomic query: each code maps to
        ' the query name plus the alias, unbracketed and then bracketed again as an alias where
        ' needed. Empty codes are skipped because an empty pattern would match between characters.
        ' Longest codes go first: if one indicator's code were s.Amount and another's
        ' SUM(s.Amount), the filter SUM(s.Amount)>10 is rewritten whole instead of having its
        ' inner s.Amount replaced first.
        Dim sustituciones = AtomicQueries.SelectMany(Function(aq) aq.ColumnasIndicador.Select(Function(c) New With {
                                .Codigo = CStr(c.Expression.Code(config)),
                                .Referencia = $"{aq.Name}.{c.AliasEncorchetado(d).Desencorcheta(d).EncorchetaAliasSiToca(d)}"})).
                            Where(Function(x) Not String.IsNullOrEmpty(x.Codigo)).
                            OrderByDescending(Function(x) x.Codigo.Length).ToList
        For Each s In sustituciones
            sql = ReemplazaExpresion(sql, s.Codigo, s.Referencia)
        Next
        Return sql
    End Function
    Friend Iterator Function Variables() As IEnumerable(Of ISqlVariable)
        ' Yields every assignment of every WITH item, in order; yields nothing when there is no
        ' WITH list or an item has no assignments.
        For Each item In ExtensionesDeEnumerable.EmptyIfNull(WithList?.Items)
            For Each [Variable] In ExtensionesDeEnumerable.EmptyIfNull(item.AssignmentList?.Items)
                Yield [Variable]
            Next
        Next
    End Function

End Class
