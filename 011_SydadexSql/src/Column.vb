' Models one output column of a SELECT: an expression, an optional alias with its column
' definition, a source type (normal, computed or calculated) and optional column properties. Code
' renders it either as SQL, where the expression may be cast to the declared type, given a
' collation, cached per Config and aliased, or as the query language's own text, with COMPUTED or
' CALCULATE prefixes, the declared type and the properties. The column is sorted into dimension or
' measure by following the columns it references; that choice decides GROUP BY inclusion and the
' default bundle. The remaining members build the select expressions and join conditions used when
' several atomic queries of the same SelectStm are combined by full join.
Imports System.Globalization
Partial Public Class Column
    Inherits ScriptNode
    Implements ICronoColumn, IColumn

    Private ReadOnly ColumnProperties As ColumnProperties

    ''' <summary>
    ''' Filled on first read of Tags, then reused.
    ''' </summary>
    Private _Tags As StringDictionary(Of Object)
    ''' <summary>
    ''' Holds the SQL expression text per Config once SqlExpressionCode has built it; later changes
    ''' to Expression or ColumnDefinition do not alter text already stored for a Config.
    ''' </summary>
    Private DicExpressionCode As New ConcurrentDic(Of Config, String)
    ''' <summary>
    ''' Only Calculate and Computed are tested; any other value makes the column neither calculated
    ''' nor computed.
    ''' </summary>
    Private ColumnSourceType As ColumnSourceType

    Friend Expression As Expression

    Private Property ColumnAlias As ColumnAlias
    Friend ReadOnly Property ColumName As ColumnName
        Get
            If Me.ColumnAlias IsNot Nothing Then
                Return Me.ColumnAlias.ColumnName
            Else
                Return Nothing
            End If
        End Get
    End Property

    Friend ReadOnly Property NoMerge As Boolean
        Get
            ' Computed columns are never merged, whatever the properties say; otherwise the
            ' NoMerge flag from the properties decides, and with no properties the result is
            ' False.
            Return Me.IsComputed Or (Me.ColumnProperties IsNot Nothing AndAlso Me.ColumnProperties.NoMerge)
        End Get
    End Property

    Friend ReadOnly Property ISAutoincrement As Boolean
        Get
            Return If(Me.ColumnDefinition?.DataType?.IsAutoincrement, False)
        End Get
    End Property

    Friend ReadOnly Property HasAllowNullRestriction As Boolean
        Get
            ' True only when a NULL/NOT NULL constraint exists and is not NOT NULL; with no
            ' definition or no such constraint the comparison yields Nothing and the result is
            ' False.
            Return If(Me.ColumnDefinition?.NullNotNullConstraint?.IsNotNull = False, False)
        End Get
    End Property

    Friend ReadOnly Property DefaultExpression() As Expression
        Get
            Return ColumnProperties?.DefaultExpression
        End Get
    End Property

    Public Overrides Property Catalog As ICatalog
        Get
            ' Calculated columns report no catalog, whatever was assigned through the setter.
            If Me.IsCalculated Then
                Return Nothing
            Else
                Return MyBase.Catalog
            End If
        End Get
        Set(value As ICatalog)
            MyBase.Catalog = value
        End Set
    End Property

    Public ReadOnly Property Tags As StringDictionary(Of Object) Implements ICronoColumn.Tags
        Get
            If _Tags Is Nothing Then
                ' Uses the dictionary from the column properties when one exists, otherwise an
                ' empty one, so callers never get Nothing.
                If Me.ColumnProperties?.Tags?.Dic IsNot Nothing Then
                    _Tags = Me.ColumnProperties.Tags.Dic
                Else
                    _Tags = New StringDictionary(Of Object)
                End If
            End If
            Return _Tags
        End Get
    End Property

    Public Property Query As ICronoConsulta Implements ICronoColumn.Query
        Get
            ' Read-only through the interface: the query is always the enclosing SelectStm and
            ' setting it throws.
            Return SelectStm
        End Get
        Set(value As ICronoConsulta)
            Throw New NotSupportedException
        End Set
    End Property

    Friend ReadOnly Property TieneMarcaPK As Boolean
        Get
            Return ColumnAlias IsNot Nothing AndAlso ColumnAlias.TieneMarcaPK
        End Get
    End Property


    Friend Sub New(nombreAlias As String)
        Me.New(New ColumnAlias(nombreAlias))
    End Sub

    Friend Sub New(Alias1 As ColumnAlias)
        Me.New(Nothing, Alias1)
    End Sub

    Friend Sub New(Expr As Expression, sampleColumn As Column)
        Me.New(Expr, New ColumnAlias(sampleColumn), ColumnSourceType.Normal, Nothing)
    End Sub

    Friend Sub New(Expr As Expression, Alias1 As ColumnAlias)
        Me.New(Expr, Alias1, ColumnSourceType.Normal, Nothing)
    End Sub

    ''' <summary>
    ''' With no alias, the alias is later derived from the expression by the Alias property.
    ''' </summary>
    Friend Sub New(Expr As Expression, Alias1 As ColumnAlias, _ColumnSourceType As ColumnSourceType, prop As ColumnProperties)
        Me.ColumnAlias = Alias1
        Me.ColumnSourceType = _ColumnSourceType
        Me.Expression = Expr
        Me.ColumnProperties = prop
        ' Soporte para BK
        Dim unaryValue = Me.Expression?.ColumnIdentifier
        ' A BK mark on a plain column identifier is moved to the alias column name, so afterwards
        ' only the alias carries it; when there is no alias one is built from the identifier name
        ' and linked back through Padre to this column.
        If unaryValue IsNot Nothing AndAlso unaryValue.TieneMarcaBK Then
            If Alias1 Is Nothing Then
                Me.ColumnAlias = New ColumnAlias(New ColumnName(unaryValue.IdentifierName.EncorchetaSiToca()), Nothing)
                Me.ColumnAlias.Padre = Me
                Me.ColumnAlias.ColumnName.Padre = Me.ColumnAlias
            End If
            Me.ColumnAlias.ColumnName.TieneMarcaBK = True
            Me.Expression.ColumnIdentifier.TieneMarcaBK = False
        End If
    End Sub

    Friend ReadOnly Property ColumnDefinition As ColumnDefinition
        Get
            Return ColumnAlias?.ColumnDefinition
        End Get
    End Property

    Friend Overrides Function Code(config As Config) As SqlString
        ' SQL configs go through SqlCode, and any failure there is wrapped with the alias name so
        ' the failing column can be identified.
        If config.IsSql Then
            Try
                Return SqlCode(config)
            Catch ex As Exception
                Throw New ColumnQueryException(AliasName, ex)
            End Try
        Else

            Dim value As SqlString = Me.Expression.Code(config)
            Dim sql As SqlString = value
            If IsComputed Then
                sql = $"COMPUTED {sql}"
            ElseIf IsCalculated Then
                sql = $"CALCULATE {sql}"
            End If

            Dim aliasEscape As String = AliasEncorchetado(config)

            Dim cDataType As String = ColumnDefinition?.Code(config).SQL

            ' An alias starting with "@" is written as an assignment, e.g. "@v=a+b"; otherwise
            ' "a+b" with alias Total gives "a+b AS Total".
            If (ColumName?.Name.StartsWith("@")) = True Then
                sql = $"{aliasEscape}={sql}"
            ElseIf value <> aliasEscape And aliasEscape <> "*" And aliasEscape <> "" Then
                sql = sql & " AS " & aliasEscape
            ElseIf Not ExtensionesDeEnumerable.IsNullOrEmpty(cDataType) Then
                sql = sql & " AS " & aliasEscape
            End If

            If Not ExtensionesDeEnumerable.IsNullOrEmpty(cDataType) Then
                sql = sql & " " & cDataType
            End If

            sql = sql.Trim

            ' Column properties, when they render to anything, are appended last, after the data
            ' type.
            If Me.ColumnProperties IsNot Nothing Then
                Dim sb2 = Me.ColumnProperties.Code(config)
                If Not String.IsNullOrEmpty(sb2) Then
                    sql = sql & " " & sb2
                End If
            End If

            Return sql
        End If
    End Function

    ''' <summary>
    ''' Applies the same alias rules as the non-SQL branch of Code, but takes the expression from
    ''' the per-Config cache and never appends a data type, because the type is already applied as a
    ''' cast.
    ''' </summary>
    Friend Function SqlCode(config As Config) As SqlString

        Dim sql As String = SqlExpressionCode(config)
        Dim result As SqlString = sql
        Dim aliasEscape As String = AliasEncorchetado(config.Dialect)
        If (ColumName?.Name.StartsWith("@")) = True Then
            result = $"{aliasEscape}={result}"
        ElseIf sql <> aliasEscape And aliasEscape <> "*" And aliasEscape <> "" Then
            result = result & " AS " & aliasEscape
        End If
        Return result.Trim
    End Function

    Friend Function SqlExpressionCode(config As Config) As String

        ' Only SQL configs may reach here; the cache is keyed by the whole Config.
        If Not config.IsSql Then Throw New NotImplementedException
        Return DicExpressionCode.GetOrAdd(config,
                    Function()
                        Dim s As SqlString = Me.Expression.Code(config)
                        Dim d As DataType = Me.ColumnDefinition?.DataType
                        ' A declared type wraps the expression, e.g. expression "x" with type int
                        ' gives "cast(x AS int)", and a collation, when present, is appended after
                        ' the cast.
                        If d IsNot Nothing Then
                            s = $"cast({s} AS {d.Code(config)})"
                        End If
                        If Me.ColumnDefinition?.Collation IsNot Nothing Then s = $"{s} {Me.ColumnDefinition.Collation.Code(config)}"
                        Return s
                    End Function)

    End Function

    Friend Function HasDefault() As Boolean
        Return Me.DefaultExpression IsNot Nothing
    End Function

    Friend ReadOnly Property NullNotNullConstraint() As INullNotNullConstraint
        Get
            Return Me.ColumnAlias?.ColumnDefinition?.ConstraintList?.NullNotNullConstraint
        End Get
    End Property

    ''' <summary>
    ''' Runs the recursion check before the calculated check, so a cycle is reported as a cycle and
    ''' not as a calculated reference.
    ''' </summary>
    Protected Friend Overrides Sub Inicializar()
        ' Comprueba que no hay una relación recursiva
        ErrorSiRecursiva()
        If Not Me.IsCalculated Then
            For Each unaryValue In Me.Identificadores
                If (unaryValue.Column IsNot Nothing AndAlso unaryValue.Column.IsCalculated) Then
                    Throw New QueryException("Una columna no calculada no puede referenciar a una columna calculada.")
                End If
            Next
        End If

    End Sub

    Public Property IsCalculated As Boolean Implements ICronoColumn.IsCalculated
        Get
            Return Me.ColumnSourceType = ColumnSourceType.Calculate
        End Get
        Set(value As Boolean)
            Throw New NotImplementedException
        End Set
    End Property

    Public ReadOnly Property IsCalculatedOrComputed As Boolean
        Get
            Return IsCalculated Or IsComputed
        End Get
    End Property

    Public ReadOnly Property IsComputed As Boolean
        Get
            Return Me.ColumnSourceType = ColumnSourceType.Computed
        End Get
    End Property

    ''' <summary>
    ''' A calculated column may only reference names that FindColumn can resolve in the same SELECT;
    ''' a normal column may not reference any calculated column.
    ''' </summary>
    Friend Sub VerificaColumnaCalculate()
        If (Me.IsCalculated) Then

            Dim select1 As SelectStm = Me.SelectStm
            For Each unaryValue In Me.Identificadores
                If (select1.FindColumn(unaryValue.IdentifierName) Is Nothing) Then
                    Throw New QueryException("En una columna calculada solo se pueden referenciar columnas que aparecen en la claúsula SELECT")
                End If
            Next
        Else
            For Each unaryValue In Me.Identificadores
                If (unaryValue.Column IsNot Nothing AndAlso unaryValue.Column.IsCalculated) Then
                    Throw New QueryException(StringUtils.Format("Una columna normal ({0}) no puede referenciar a una columna calculada ({1}).", Me.AliasName, unaryValue.Column.AliasName))
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Collects the WHERE fragments attached to the identifiers inside the expression, drops
    ''' duplicates and joins them with AND.
    ''' </summary>
    Friend Function ClausulaWhereImplicita(config As Config) As String
        Return Me.Expression.UnaryExpressionsInteriores.
            SelectMany(Function(u) u.FiltroColumnaWhere).SelectMany(Function(sl) sl.SqlsWhere(config)).
            Distinct.
            JoinAND()
    End Function

    ''' <summary>
    ''' Non-SQL output keeps the alias's own code, or falls back to the alias name bracketed with
    ''' SQL Server rules.
    ''' </summary>
    Friend Function AliasEncorchetado(config As Config) As String
        If config.IsSql Then
            Return Me.AliasEncorchetado(config.Dialect)
        Else
            If Me.ColumnAlias IsNot Nothing Then
                Return Me.ColumnAlias.Code(config)
            Else
                Return AliasName.EncorchetaSiToca(SqlDialect.SQLServer)
            End If

        End If

    End Function

    ''' <summary>
    ''' An explicit column name is rendered for the dialect; a derived alias such as "expr2" is
    ''' bracketed only as the dialect requires.
    ''' </summary>
    Public Function AliasEncorchetado(dialect As SqlDialect) As String
        If ColumName IsNot Nothing Then
            Return ColumName.SQL(dialect)
        Else
            Return AliasName.EncorchetaAliasSiToca(dialect)
        End If
    End Function

    ''' <summary>
    ''' One-based position among the columns of the enclosing select; a column not found there gives
    ''' 0.
    ''' </summary>
    Friend Function ColumnNumber() As Integer
        Return Me.SelectStm.Columns.ToList().IndexOf(Me) + 1
    End Function
    ''' <summary>
    ''' A column is a dimension when it is not calculated, has no indicators and every column it
    ''' references is itself a dimension, checked recursively; a column with neither indicators nor
    ''' references counts as a dimension.
    ''' </summary>
    Public Function EsDimension() As Boolean
        If Me.IsCalculated Or Me.TieneIndicadores() Then
            Return False
        End If

        For Each c In ColumnasReferenciadas
            If Not (c.EsDimension) Then
                Return False
            End If
        Next
        Return True
    End Function


    Friend Function TieneIndicadores() As Boolean
        Return Me.Expression.TieneIndicadores
    End Function
    Friend Function EsConstante() As Boolean
        ' Counts only the fields of the expression, not those of its WHERE filters.
        Return Me.Expression.Campos.Count = 0
    End Function
    Friend Function EsExpresionConstante() As Boolean
        ' A missing "IsConstant" tag converts to False, so only the expression itself or a True
        ' tag makes the column constant.
        Return Me.Expression.EsConstante() OrElse CBool(Me.Tags.Eval("IsConstant")) OrElse Me.Expression.IsNullValue()
    End Function
    ''' <summary>
    ''' Constant dimensions and window-function dimensions stay out of GROUP BY.
    ''' </summary>
    Friend Function IncluirEnGroupBy() As Boolean
        Return Me.EsDimension AndAlso Not Me.EsExpresionConstante AndAlso Not Me.Expression.ContainsOverFunction
    End Function

    Public ReadOnly Property EsDimensionTiempo As Boolean
        Get
            If Me.EsDimension() Then
                ' TrueForAll holds on an empty list, so a dimension with no fields also counts as
                ' a time dimension.
                Return Me.Expression.Campos.ToList().TrueForAll(Function(c) c.EsCampoDeTablaDeTiempo())
            End If
            Return False
        End Get
    End Property

    Friend ReadOnly Property EsCampo As Boolean
        Get
            Return Me.Expression.IsUnary AndAlso Me.Campos.Count = 1
        End Get
    End Property

    Friend ReadOnly Property Campos As IEnumerable(Of ITableColumn)
        Get
            Dim fi = Me.Expression.Campos.ToList()
            ' Fields used by the expression's WHERE filters are added to the expression's fields;
            ' the list may hold duplicates.
            fi.AddRange(Me.Expression.FiltrosWhere.SelectMany(Function(f) f.Campos))
            Return fi
        End Get
    End Property

    Public ReadOnly Property Tablas As IEnumerable(Of ITable)
        Get
            Dim r1 = Me.Campos.Select(Function(c) c.Table).Distinct.ToList()

            ' Filter tables are appended after the distinct field tables without a second
            ' Distinct, then AgregaTablasAdicionales completes the list.
            r1.AddRange(Me.Expression.FiltrosWhere.SelectMany(Function(f) f.Tablas))
            Return AtomicQuery.AgregaTablasAdicionales(r1)

        End Get
    End Property

    Friend Function EsCompatibleCon(tp As ITable, forbiddenTables As IEnumerable(Of ITable)) As Boolean
        ' Busca las tablas secundarios
        Dim l As List(Of ITable) = Me.Expression.Campos.Select(Function(c) c.Table).SkipNulls.Distinct.ToList()
        For Each t In l
            ' Each table must be reachable from tp, and when forbidden tables are given, the path
            ' to it must not pass through any of them.
            If Not Me.SelectStm.SePuedeLlegar(tp, t) Then
                Return False
            End If
            If forbiddenTables.EmptyIfNull.Count <> 0 AndAlso tp.IntermediateTablesTo(t).ContainsAny(forbiddenTables) Then
                ' Obliga a QC a buscar una alternativa
                Return False
            End If

        Next


        Return True

    End Function

    ''' <summary>
    ''' Walks the referenced columns depth first, carrying the column where the walk started;
    ''' reaching that column again throws.
    ''' </summary>
    Private Sub ErrorSiRecursiva(Optional inicial As Column = Nothing)

        ' Comprueba que no hay una relación recursiva
        If inicial Is Me Then
            Throw New QueryException("Existe una referencia recursiva sobre la columna " & AliasName)
        End If

        Dim l As List(Of Column) = Me.Identificadores.Where(Function(i As IdentifierValue) i.Column() IsNot Nothing).Select(Function(i As IdentifierValue) i.Column).ToList()
        l.ForEach(Sub(c As Column) c.ErrorSiRecursiva(If(inicial, Me)))

    End Sub
    Friend Function ExpresionEnComun(config As Config) As String
        ' Until the SelectStm is calculated the plain SQL expression is used; afterwards the
        ' column is validated and read from the atomic queries through SelectParaFullJoin.
        If Not Me.SelectStm.YaCalculada Then
            Return Me.SqlExpressionCode(config)
        End If

        Me.VerificaColumnaCalculate()
        Return Me.SelectParaFullJoin(config)

    End Function

    Friend Function SelectParaFullJoin(config As Config) As String
        Dim sql As String

        Dim dialect As SqlDialect = config.ActualDialect()
        ' The alias is stripped of brackets and re-bracketed as an alias for the dialect, so it
        ' matches the names the atomic queries expose.
        Dim aliasEscape As String = Me.AliasEncorchetado(dialect).Desencorcheta(dialect).EncorchetaAliasSiToca(dialect)
        Dim l As IEnumerable(Of AtomicQuery) = Me.SelectStm.AtomicQueries()
        If Me.EsDimension Then
            ' A dimension is read from each atomic query that returns it; two queries q1 and q2
            ' give "coalesce(q1.[Region],q2.[Region])", since after a full join either side may be
            ' null.
            Dim l2 = l.Where(Function(e) e.ColumnasDimension.Contains(Me)).Select(Function(e) $"{e.Name}.{aliasEscape}").ToList()
            If l2.Count = 1 Then
                sql = l2.Single
            Else
                Dim s As String = String.Join(",", l2)
                sql = $"coalesce({s})"
            End If

        Else
            ' A measure answered by one atomic query is read from it by its alias, as the dimensions are; a
            ' column whose indicators are spread over several atomic queries keeps its own expression.
            Dim propias = l.Where(Function(e) e.ColumnasIndicador.Contains(Me)).ToList
            If propias.Count = 1 Then
                sql = $"{propias.Single.Name}.{aliasEscape}"
            Else
                sql = Me.Expression.SQL(dialect)
            End If
        End If
        Return sql

    End Function


    ''' <summary>
    ''' Builds the join condition between atomic query e and the queries already joined before it;
    ''' returns Nothing when none of the earlier queries carries this column as a dimension.
    ''' </summary>
    Friend Function OnParaFullJoin(e As AtomicQuery, previas As IEnumerable(Of AtomicQuery), config As Config) As String
        Dim sql As String

        Dim aliasEscape As String = Me.AliasEncorchetado(config.ActualDialect()).Desencorcheta(config.ActualDialect).EncorchetaAliasSiToca(config.ActualDialect)

        Dim l As IEnumerable(Of String) = previas.Where(Function(ep) ep.ColumnasDimension.Contains(Me)).
                Select(Function(ep) ep.Name & "." & aliasEscape)
        If l.Count = 0 Then
            sql = Nothing
        Else
            Dim f1 As String = $"{e.Name}.{aliasEscape}"
            Dim f2 As String = String.Join(",", l)
            ' With several earlier queries their values are merged with coalesce, matching the
            ' form SelectParaFullJoin produces.
            If l.Count > 1 Then
                f2 = $"coalesce({f2})"
            End If
            ' Postgres gets plain equality; other dialects also match rows where both sides are
            ' null, e.g. "q3.[R]=q1.[R] OR (q1.[R] IS NULL AND q3.[R] IS NULL)".
            If config.Dialect = SqlDialect.Postgres Then
                sql = $"{f1}={f2}"
            Else
                sql = $"{f1}={f2} OR ({f2} IS NULL AND {f1} IS NULL)"
            End If
        End If


        Return sql
    End Function


    Friend Function SelectEnComun(nombreComun As String, config As Config) As String


        Dim sql As String
        Dim dialect As SqlDialect = config.ActualDialect

        ' Dimensions are read from the common source by alias; other columns get their combined
        ' expression aliased with the same name.
        If Me.EsDimension() Then
            sql = $"{nombreComun}.{AliasEncorchetado(dialect)}"
        Else
            sql = $"{ExpresionEnComun(config)} AS {AliasEncorchetado(dialect)}"
        End If
        Return sql


    End Function

    Friend Function SelectSqlEnMemoria(motor As Config) As String
        Dim sql As String

        Dim dialect As SqlDialect = motor.ActualDialect
        ' A non-calculated value is already present by alias; a calculated one is rendered in full
        ' with Code for the given config.
        If Not Me.IsCalculated Then
            sql = Me.AliasEncorchetado(dialect)
        Else
            sql = Me.Code(motor)

        End If
        Return sql


    End Function

    Friend ReadOnly Property ContainsOver As Boolean
        Get
            Return Me.Expression.ContainsOverFunction
        End Get
    End Property


#Region "IColumn"

    Public Function Name() As String Implements IColumn.Name
        Return AliasName
    End Function

    Public Function ColumnDataType() As String Implements IColumn.ColumnDataType
        Return Me.ColumnDefinition?.DataType?.SQL
    End Function

    Public Function IsPK() As Boolean Implements IColumn.IsPK
        Return Me.ColumnDefinition?.PrimaryKeyConstraint IsNot Nothing
    End Function

    Public Function IsFK() As Boolean Implements IColumn.IsFK
        Return Me.ColumnDefinition?.ForeignKey IsNot Nothing
    End Function

    Friend ReadOnly Property ForeignKey() As IForeignConstraint
        Get
            Return Me.ColumnAlias?.ColumnDefinition?.ConstraintList?.ForeignKey
        End Get
    End Property

    Private Function IsNotNull() As Boolean Implements IColumn.IsNotNull
        Return Me.ColumnDefinition IsNot Nothing AndAlso Me.ColumnDefinition.IsNotNull()
    End Function

    Public Function IsUnique() As Boolean Implements IColumn.IsUnique
        Return Me.ColumnDefinition?.UniqueUniqueConstraint IsNot Nothing
    End Function

    Public Function IsNonUnique() As Boolean Implements IColumn.IsNonUnique
        Return Me.ColumnDefinition?.NonUniqueConstraint IsNot Nothing
    End Function

    Public Function IsClustered() As Boolean Implements IColumn.IsClustered
        ' A missing definition gives a Nothing result, which ByDefaultFalse turns into False.
        Return (Me.ColumnDefinition?.IsClustered()).ByDefaultFalse
    End Function

    Public Function DefaultValue() As String Implements IColumn.DefaultValue
        Return Me.ColumnDefinition?.DefaultConstraint?.Valor()
    End Function

    Public Function ComputedExpression() As IExpression Implements IColumn.ComputedExpression
        ' Only computed columns expose their expression here; normal and calculated ones return
        ' Nothing.
        If Me.IsComputed Then
            Return Me.Expression
        Else
            Return Nothing
        End If

    End Function

    Public Function BkMark() As Boolean Implements IColumn.IsBK
        Return Me.TieneMarcaPK
    End Function


#End Region

    Friend ReadOnly Property AliasName As String
        Get
            Return [Alias]
        End Get
    End Property

    Public Property [Alias] As String Implements ICronoColumn.Alias
        Get

            ' The alias comes from the explicit alias first, then from a column reference in the
            ' expression, then from the column's position.
            If Me.ColumnAlias IsNot Nothing Then
                Return Me.ColumnAlias.Name.SinCorchetes
            ElseIf Me.Expression.ColumnIdentifier IsNot Nothing Then
                ' A plain column reference uses the last part of its identifier, e.g.
                ' "t.Sales" gives "Sales". A variable or a parenthesized column is no such reference.
                Return Me.Expression.ColumnIdentifier.Partes().Last.SinCorchetes
            ElseIf Me.SelectStm Is Nothing Then
                Return ""
            Else
                ' Under a CustomSelect an unaliased expression has no name at all.
                If Me.SelectStm.CustomSelect IsNot Nothing Then
                    Return String.Empty
                Else
                    Dim clause As ColumnsClause = CType(Me.ColumnSource.Padre.Padre, ColumnsClause)
                    ' The one-based position in the enclosing ColumnsClause gives names such as
                    ' "expr3" for the third column.
                    Return "expr" & ((clause.Columns.ToList().IndexOf(Me).ToString().Trim() + 1)).ToString(CultureInfo.InvariantCulture)
                End If
            End If

        End Get
        Set(value As String)
            Throw New NotImplementedException()
        End Set
    End Property


    Private Property ICronoColumn_Expression As IExpression Implements ICronoColumn.Expression
        Get
            Return Me.Expression
        End Get
        Set(value As IExpression)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property Formato As String Implements ICronoColumn.Formato
        Get
            Return Nothing
        End Get
        Set(value As String)
            Throw New NotImplementedException
        End Set
    End Property

    Friend ReadOnly Property Bundle As Bundle
        Get
            Return Me.ColumnProperties?.Bundle
        End Get
    End Property

    Friend ReadOnly Property ActualBundle As Bundle
        Get
            Dim bv = Me.Bundle
            ' An explicit bundle is first checked against this column by Validate.
            If bv IsNot Nothing Then
                Return bv.Validate(Me)
            End If

            ' Group-by columns and columns with a window function get no bundle; any other column
            ' defaults to "sum".
            If Me.IncluirEnGroupBy() Then
                Return New Bundle(BundleType.None)
            End If
            If Me.Expression.ContainsOverFunction Then
                Return New Bundle(BundleType.None)
            End If
            Return New Bundle("sum")
        End Get
    End Property

    ''' <summary>
    ''' Yields the columns that the expression's identifiers resolve to, lazily and in identifier
    ''' order, skipping identifiers that resolve to no column.
    ''' </summary>
    Private ReadOnly Iterator Property ColumnasReferenciadas As IEnumerable(Of Column)
        Get
            For Each i As IdentifierValue In Me.Identificadores
                Dim c As Column = i.Column()
                If c IsNot Nothing Then
                    Yield c
                End If
            Next
        End Get
    End Property

End Class
