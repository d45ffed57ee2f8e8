''' <summary>
''' Represents one or more select statements joined by a single kind of union keyword. The flag
''' properties read from the first select. Members that need one underlying query go through
''' SydadexConsulta, which works only with exactly one select. In SQL mode, a union inside a
''' StatementList expands into materialization and snowflake-check statements followed by the
''' generated query; anywhere else it renders only the generated query. SelectStatement and
''' SentenciaSQL are computed once and cached.
''' </summary>
Friend Class UnionStatement
    Inherits SqlStm
    Implements ISydadexConsulta, IQueryInstruction

    ''' <summary>
    ''' Add puts each new select in front, so First, which every flag property reads, is the most
    ''' recently added select.
    ''' </summary>
    Friend SelectItems As IEnumerable(Of SelectStm)
    ''' <summary>
    ''' Empty until the first Add; every later Add must pass the same keyword.
    ''' </summary>
    Private tipoUnion As String = String.Empty

    Public Property IsSelectAll As Boolean Implements ISydadexConsulta.IsSelectAll
        Get
            Return Me.SelectItems.First.IsSelectAll
        End Get
        Set(value As Boolean)

        End Set
    End Property

    Public Property IsSelectDistinct As Boolean Implements ISydadexConsulta.IsSelectDistinct
        Get
            Return Me.SelectItems.First.IsSelectDistinct
        End Get
        Set(value As Boolean)

        End Set
    End Property

    Public Property IsTop As Boolean Implements ISydadexConsulta.IsTop
        Get
            Return Me.SelectItems.First.IsTop
        End Get
        Set(value As Boolean)

        End Set
    End Property

    Public Property IsPercent As Boolean Implements ISydadexConsulta.IsPercent
        Get
            Return Me.SelectItems.First.IsPercent
        End Get
        Set(value As Boolean)

        End Set
    End Property

    Public Property TopLimit As Integer Implements ISydadexConsulta.TopLimit
        Get
            Return Me.SelectItems.First.TopLimit
        End Get
        Set(value As Integer)

        End Set
    End Property

    Public Property Checksnowflake As Boolean Implements ISydadexConsulta.Checksnowflake
        Get
            Return Me.SelectItems.First.Checksnowflake
        End Get
        Set(value As Boolean)

        End Set
    End Property

    Sub New(item As SelectStm)
        MyBase.New(InstructionType.Union)
        Me.SelectItems = {item}
    End Sub

    ''' <summary>Añadir</summary>
    ''' <param name="stm"></param>
    ''' <param name="tipoUnion"></param>
    Public Sub Add(stm As SelectStm, tipoUnion As String)
        ' Enumerable.Union also drops a select equal to one already present. The result is a
        ' deferred query that is re-evaluated on each enumeration.
        Me.SelectItems = {stm}.Union(Me.SelectItems)
        ' Example: UNION followed by UNION is accepted, while UNION followed by UNION ALL throws
        ' QueryException.
        If Me.tipoUnion = String.Empty Then
            Me.tipoUnion = tipoUnion
        ElseIf Me.tipoUnion = tipoUnion Then
            'Correcto
        Else
            Throw New QueryException("No se pueden utilizar las clausulas UNION y UNION ALL en una misma sentencia", Nothing)
        End If
    End Sub

    Private _SelectStatement As SelectStm
    Friend Function SelectStatement() As SelectStm
        ' With several selects, the RenreVo text is wrapped in SELECT * FROM (...) and reparsed
        ' into one select that stands for the whole union. The cached result does not reflect
        ' later Adds.
        If Me._SelectStatement Is Nothing Then
            If Me.SelectItems.Count = 1 Then
                Me._SelectStatement = Me.SelectItems.Single
            Else
                Dim sql = $"SELECT * FROM  ({Me.RenreVo})"
                Me._SelectStatement = sql.ParseSingleSelect(Nothing)
            End If

        End If

        Return Me._SelectStatement
    End Function


    Public Overrides Property Catalog As ICatalog
        Get
            Return MyBase.Catalog
        End Get
        Set(value As ICatalog)
            MyBase.Catalog = value
        End Set
    End Property

    Friend Overrides Function SqlCode(config As Config) As SqlString
        If config.IsSql Then
            ' Inside a StatementList the base rendering is used; anywhere else only the generated
            ' query text is emitted.
            If TypeOf Me.Padre Is StatementList Then
                Return MyBase.SqlCode(config)
            Else
                Return Me.SentenciaGenerada(config).SQL(config)
            End If

        Else
            Dim constructor2 As New System.Text.StringBuilder
            ' Each select is trimmed. The union keyword then starts a new line, followed by a
            ' space when the next select is one line or by a line break when it spans several.
            constructor2.Append(Me.SelectItems.First.Code(config).TrimCrLf)
            For Each selectedItems In Me.SelectItems.Skip(1)
                Dim temp = selectedItems.Code(config).TrimCrLf
                constructor2.AppendLine()
                constructor2.Append(Me.tipoUnion & If(temp.Lineas.Count = 1, " ", vbNewLine))
                constructor2.Append(temp)
            Next

            constructor2.AppendLine()
            Return constructor2.ToString
        End If

    End Function

    Friend Overrides Function Codes(config As Config) As IEnumerable(Of SqlString)
        If config.IsSql AndAlso TypeOf Me.Padre Is StatementList Then
            'Los RemoteTables de la sentencia se mueven a los consultas materializadas
            Me.SelectItems.ToList.ForEach(Sub(s) s.IniRemotes(config))

            Dim listaInter As New List(Of SqlString)
            listaInter.AddRange(Me.ConsultasMaterializablesInteriores.SelectMany(Function(c) c.SentenciasMaterializacion(config)))
            listaInter.AddRange(Me.SentenciasCheckSnowflakesInteriores(config))

            Dim sentencia = Me.SentenciaGenerada(config)
            listaInter.Add(sentencia.SQL(config))
            Return listaInter
        Else
            Return MyBase.Codes(config)
        End If
    End Function

    Friend Function SentenciaCheckSnowflake(config As Config) As String
        ' Produces one check statement per select, taken from its FROM clause, with blank lines
        ' between them.
        Return String.Join(vbNewLine & vbNewLine,
                           Me.SelectItems.Select(Function(stm) stm.FromClause.SentenciaCheckSnowflake(config)))
    End Function

    Private _SentenciaSQL As ISql
    Function SentenciaSQL(config As Config) As ISql
        Dim dialect = config.ActualDialect
        ' The first call decides the value: one select delegates to it, and several are wrapped as
        ' AnySql over this union's SQL for the current dialect. Later calls return the cache
        ' whatever config is passed.
        If Me._SentenciaSQL Is Nothing Then
            If Me.SelectItems.Count = 1 Then
                Me._SentenciaSQL = Me.SelectItems.Single.SentenciaSQL(config)
            Else
                Me._SentenciaSQL = New AnySql(Me.SQL(dialect), False)
            End If

        End If

        Return Me._SentenciaSQL
    End Function

    Friend Function SentenciaGenerada(config As Config) As SentenciaSQL
        Dim lista = Me.SelectItems _
            .Select(Function(i) i.SentenciaGenerada(config)) _
            .ToList
        If lista.Count = 1 Then
            Return lista.Single
        Else
            ' With several selects, the WITH items of every branch are gathered into one list. The
            ' bodies, stripped of their WITH, are joined by a newline, the keyword, and a space if
            ' every body is one line or a newline otherwise. Two one-line bodies A and B give A,
            ' newline, UNION B.
            Dim listaWiths = lista _
                    .SelectMany(Function(isql) isql.TodosLosWithsLimpios(config)) _
                    .ToList
            Dim listaBody = lista _
                    .Select(Function(isql) isql.SqlSinWith(config).TrimCrLf) _
                    .ToList
            Dim content = String.Join(vbNewLine & tipoUnion & If(listaBody.ToList.TrueForAll(Function(ss) ss.Lineas.Count = 1), " ", vbNewLine), listaBody)

            Return New SentenciaSQL(listaWiths, content)

        End If
    End Function

    Function SydadexConsulta() As ISydadexConsulta
        ' Throws NotImplementedException for more than one select, so Columns, OrderBy, Name and
        ' Predicates through the interface work only on a single select.
        If Me.SelectItems.Count = 1 Then
            Return Me.SelectItems.Single
        Else
            Throw New NotImplementedException
        End If

    End Function

    Public Function Columns() As IEnumerable(Of Column)
        ' Unlike the interface Columns, this goes through SelectStatement, so it also answers for
        ' a union of several selects.
        Return (Me.SelectStatement?.Columns).EmptyIfNull
    End Function

    Private Property Columns1 As IEnumerable(Of ISydadexColumn) Implements ISydadexConsulta.Columns
        Get
            Return Me.SydadexConsulta.Columns
        End Get
        Set(value As IEnumerable(Of ISydadexColumn))
            Me.SydadexConsulta.Columns = value
        End Set
    End Property

    Public Property OrderBy As IEnumerable(Of ISydadexOrderItem) Implements ISydadexConsulta.OrderBy
        Get
            Return Me.SydadexConsulta.OrderBy
        End Get
        Set(value As IEnumerable(Of ISydadexOrderItem))
            Me.SydadexConsulta.OrderBy = value
        End Set
    End Property

    ''' <summary>
    ''' Sql generado por Sydadex
    ''' </summary>
    ''' <returns></returns>
    Public Function RenreVo() As String Implements ISydadexConsulta.RenreVo
        ' Several items are rendered by CodeRenreVo instead of delegating.
        If Me.SelectItems.Count = 1 Then
            Return Me.SydadexConsulta.RenreVo()
        Else
            Return Me.CodeRenreVo()
        End If

    End Function
    Private Property Catalog1 As ICatalog Implements ISydadexConsulta.Catalog
        Get
            ' Reading takes the first item that has a catalog. Writing goes through
            ' SydadexConsulta, so it throws when there are several items.
            Return Me.SelectItems _
                    .Select(Function(i) i.Catalog) _
                    .SkipNulls _
                    .FirstOrDefault
        End Get
        Set(value As ICatalog)
            Me.SydadexConsulta.Catalog = value
        End Set
    End Property

    Public Property Name As String Implements ISydadexConsulta.Name
        Get
            Return Me.SydadexConsulta.Name
        End Get
        Set(value As String)
            Me.SydadexConsulta.Name = value
        End Set
    End Property

    Public Property Predicates As IExpression Implements ISydadexConsulta.Predicates
        Get
            Return Me.SydadexConsulta.Predicates
        End Get
        Set(value As IExpression)
            Me.SydadexConsulta.Predicates = value
        End Set
    End Property

End Class
