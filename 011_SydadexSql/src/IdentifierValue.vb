''' <summary>
''' Models one name in a parsed SQL expression, which may be a dotted, bracket-aware name. It
''' decides how that name is written out. In SQL mode, Code tries these in order: a table field, a
''' catalog business item (expanded through InfraObjeto), a column of the enclosing select, and a
''' few literal forms; anything else throws. Outside SQL mode it applies GUID handling, dictionary
''' variables, renames and expression development. Objeto caches the catalog lookup for each
''' catalog. InfraObjeto caches the parsed definition, which Subexpresiones exposes to tree walks.
''' </summary>
Friend Class IdentifierValue
    Inherits Identifier
    'No es igual identifier.name que identifiervalue.identifiername!!!!
    Friend Property TieneMarcaBK() As Boolean

    Friend Name As String

    Public Sub New(name As String)
        ' The '#' test is repeated inside the MyBase.New argument because no statement may run
        ' before the base call. A single '#' is stripped and recorded: "#T" becomes "T" with
        ' TieneMarcaBK True, while "##T" is kept whole.
        MyBase.New(IdentifierType.None, If(name.StartsWith("#") And Not name.StartsWith("##"), name.Substring(1), name))
        If name.StartsWith("#") And Not name.StartsWith("##") Then
            name = name.Substring(1)
            Me.TieneMarcaBK = True
        End If
        Me.Name = name
    End Sub
    Friend ReadOnly Property IdentifierName() As String
        Get
            ' A single part is returned raw. Several parts are rejoined with SQL Server
            ' bracketing, so "dbo.T" comes back as "dbo" and "T" joined by "." and each part is
            ' bracketed when EncorchetaSiToca decides it needs it.
            If Partes.Count = 1 Then
                Return Partes.First
            Else
                Return Me.PartesEncorchetadas(SqlDialect.SQLServer)
            End If
        End Get
    End Property
    Public ReadOnly Property Partes As IEnumerable(Of String)
        Get
            ' The name is split again on each access, on dots outside brackets, and
            ' NumPartesIdentificador relies on this.
            Return Me.Name.DividePorPuntosConsiderandoCorchetes
        End Get
    End Property

    Public ReadOnly Property IsVariable As Boolean
        Get
            Return Name.StartsWith("@")
        End Get
    End Property

    Friend Function PartesEncorchetadas(config As Config) As String
        Dim estilo = config.ActualDialect
        ' In schema-only output a variable has no value yet, so it is written as NULL.
        If config.OnlySchema And IsVariable Then
            Return "NULL"
        Else
            Return Me.PartesEncorchetadas(estilo)
        End If
    End Function

    Private Function PartesEncorchetadas(estilo As SqlDialect) As String
        Dim trozos = Me.Partes
        ' Inside a ColumnAlias the name must have exactly one part, because Single throws
        ' otherwise.
        If EstaEnColumnAlias() Then
            Return trozos.Single.EncorchetaAliasSiToca(estilo)
        End If
        Return String.Join(".", trozos.Select(Function(s) s.EncorchetaSiToca(estilo)))
    End Function
    Private ReadOnly Property NumPartesIdentificador() As Integer
        Get
            Return Me.Partes.Count
        End Get
    End Property
    Public Function EsIdentificadorDeCampo() As Boolean
        ' A one-part name that is not a business item counts as a field only inside a PARTITION
        ' clause or an ON clause with a USING definition. Two-part names always count, and names
        ' of three or more parts never do.
        If (Me.NumPartesIdentificador = 1 AndAlso Me.Objeto Is Nothing) Then
            Dim particion = Me.AscendienteTipo(Of PartitionClause)()
            Dim clausulaOn = Me.AscendienteTipo(Of OnClause)()
            Dim esPartitionClauseOUsingClause = (particion IsNot Nothing) Or (clausulaOn?.UsingDefinition IsNot Nothing)
            Return esPartitionClauseOUsingClause
        End If
        Return Me.NumPartesIdentificador = 2
    End Function

    Private _CatalogoDelObjetoMemorizado As ICatalog
    Private _ObjetoCalculado As Boolean = False
    Private _Objeto As IBusinessItem

    Public Function Objeto() As IBusinessItem
        Dim cat = Catalog
        If cat Is Nothing Then
            Return Nothing
        End If
        ' When Catalog has changed, the lookup is redone. The memorized catalog is taken from the
        ' found item, so after a miss it is Nothing and every later call looks up again.
        If cat IsNot _CatalogoDelObjetoMemorizado Then
            _ObjetoCalculado = False
        End If

        If Not _ObjetoCalculado Then
            ' Only single-part names are looked up, and only outside calculated columns, QUALIFY,
            ' OVER, HAVING and column aliases, because in those places a bare name refers to a
            ' column or alias.
            Dim esNombreDeFuncion = (Me.NumPartesIdentificador = 1 AndAlso Not EstaEnColumnaCalculada() AndAlso Not IsOnQualifyClause() AndAlso Not IsOnOverClause() AndAlso Not EstaEnClausulaHaving() AndAlso Not EstaEnColumnAlias())
            If esNombreDeFuncion Then
                _Objeto = Catalog.GetBusinessItemByNameOrGuid(IdentifierName)
                _CatalogoDelObjetoMemorizado = _Objeto?.Catalog
            End If
            _ObjetoCalculado = True
        End If
        Return _Objeto
    End Function

    ''' <summary>
    ''' These date-part keywords are emitted unchanged by Code when a one-part name reaches the
    ''' database-select checks.
    ''' </summary>
    Private ConstantesConocidas As IEnumerable(Of String) =
    {"year", "quarter", "month", "dayofyear", "day", "week", "hour", "minute", "second", "milisecond", "microsecond",
    "nanosecond", "yy", "yyyy", "q", "qq", "m", "mm", "dy", "y", "d", "dd", "ww", "wk", "hh", "mi", "n", "s", "ss", "ms",
    "mcs", "ns", "weekday", "isoww", "isowk"}

    ''' <summary>
    ''' Any exception from the lookup is swallowed and read as "no business item".
    ''' </summary>
    Public Function TryObjeto() As IBusinessItem
        Try
            Return Objeto()
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The base returns False. IsVariableName gates both variable substitution in Code and the '@'
    ''' shortcut in SqlVariables.
    ''' </summary>
    Friend Overridable ReadOnly Property IsVariableName As Boolean
        Get
            Return False
        End Get
    End Property


    Public Overrides ReadOnly Property SqlVariables As IEnumerable(Of String)
        Get
            ' Variables are resolved in this order: own name, business item, table alias, bare
            ' name. The first source that applies wins.
            If IsVariableName AndAlso Name.StartsWith("@") Then
                Return {Me.Name}
            End If

            If TryObjeto() IsNot Nothing Then
                Return Objeto.SqlVariables
            End If

            If NumPartesIdentificador = 2 And Me.Catalog IsNot Nothing Then
                ' For a two-part name, the variables come from the catalog table whose alias
                ' matches the first part.
                Dim tab = Me.Catalog.Tables.FirstOrDefault(Function(t) t.TableAlias.EsEquivalente(Me.Partes.First))
                Return tab.SqlVariables
            End If

            ' A bare one-part name outside any select is itself reported as a variable.
            If NumPartesIdentificador = 1 And Me.SelectStm Is Nothing Then
                Return {Me.Name}
            End If
            Return MyBase.SqlVariables
        End Get
    End Property

    Public Function Column() As Column
        If EstaEnColumnAlias() Then
            Return Nothing
        End If
        If Me.TryObjeto IsNot Nothing Then
            Return Nothing
        End If
        If Me.SelectStm Is Nothing Then
            Return Nothing
        End If
        Dim encontrada = Me.SelectStm.FindColumn(Me.IdentifierName)
        ' A column that contains this identifier is skipped, so a column's own expression never
        ' resolves to itself.
        If encontrada IsNot Nothing AndAlso Not encontrada.Contains(Me) Then
            Return encontrada
        End If
        Return Nothing
    End Function


    ''' <summary>
    ''' The first part is treated as the table and the last as the field. If a key in Rescritura has
    ''' an alias equal to the table part, ignoring case, its replacement's alias is used. For
    ''' example, with T mapped to a table aliased X, "t.Col" becomes X.Col, bracketed as needed.
    ''' </summary>
    Private Function SqlCampo(config As Config) As String
        Dim estilo = config.ActualDialect

        Dim kk = Me.Partes

        Dim tablename = kk.First
        Dim nombreCampo = kk.Last

        For Each originalTable In config.Rescritura.Keys
            If originalTable.TableAlias.ToUpperInvariant = tablename.ToUpperInvariant Then
                tablename = config.Rescritura(originalTable).TableAlias
                Exit For
            End If
        Next
        Return $"{tablename.EncorchetaSiToca(estilo)}.{nombreCampo.EncorchetaSiToca(estilo)}"
    End Function

    Private Function EstaEnColumnAlias() As Boolean
        Return TypeOf Padre Is ColumnAlias
    End Function

    Friend Overrides Function Code(config As Config) As SqlString
        ' A variable the config was given (ApplyVariables: SqlVariables) is written as its value.
        If Me.IsVariableName AndAlso config.SqlVariables IsNot Nothing Then
            ' The match ignores a leading '@' and case, so "@Year" matches a variable named
            ' "year".
            Dim sqlVariable = config.SqlVariables.FirstOrDefault(Function(v) String.Equals(v.Name?.TrimStart("@"c), Me.Name.TrimStart("@"c), StringComparison.OrdinalIgnoreCase))
            If sqlVariable?.Expression IsNot Nothing Then Return sqlVariable.Expression.ToExpressionPropia.Code(config)
        End If
        If config.IsSql Then
            ' Two-part fields go through SqlCampo so that table rewriting applies. One-part
            ' fields, found only in PARTITION or USING, are just bracketed.
            If Me.NumPartesIdentificador = 2 AndAlso EsIdentificadorDeCampo() Then
                Return SqlCampo(config)
            End If
            If EsIdentificadorDeCampo() Then
                Return PartesEncorchetadas(config)
            End If
            If Me.Objeto IsNot Nothing Then
                Return Me.InfraObjeto().Code(config)
            End If
            If Me.Column IsNot Nothing Then
                Return Me.SqlColumna(config)
            End If
            ' When there is no database-backed select, the name is emitted as written. The checks
            ' below this one run only inside database selects.
            If Me.SelectStm Is Nothing OrElse Not Me.SelectStm.IsFromDatabase Then
                Return Me.PartesEncorchetadas(config)
            End If

            If Me.NumPartesIdentificador = 1 And ConstantesConocidas.Contains(Me.IdentifierName.ToLower) Then
                Return Me.IdentifierName
            End If
            If Me.NumPartesIdentificador = 1 And Me.IdentifierName.StartsWith("_") Then
                ' The first two characters are dropped, so "__abc" becomes "abc".
                Return Me.IdentifierName.Substring(2)
            End If
            If Me.NumPartesIdentificador = 1 And Me.IdentifierName.StartsWith("@") Then
                Return Me.IdentifierName
            End If
            If Me.EstaEnColumnAlias Then
                Return Me.PartesEncorchetadas(config)
            End If

            ' Inside a database select, a name that fits none of the cases above cannot be
            ' resolved, so it throws.
            Throw New QueryException($"Nombre de columna o objeto desconocido ({Me.IdentifierName})", Nothing)
        End If
        '//////////////////////////////////////ENTORNO NOSQL////////////////////////////////////////////

        If (config.TratamientoDeGuids <> TratamientoDeGuidsType.None) Then
            ' Under GUID handling, a business item is written as its GuidName.
            If Me.Objeto IsNot Nothing Then
                Return Me.Objeto.GuidName(config.TratamientoDeGuids)
            End If
        End If
        If Me.IsVariableName Then
            Dim dic = config.Dictionary
            ' xx is a nullable Boolean. When Dictionary is Nothing, xx is Nothing and the If
            ' condition evaluates as False. Substitution happens only when a dictionary exists and
            ' contains the variable.
            Dim xx = (dic?.ContainsVariable(Me.Name))
            If Not (xx = False) Then
                Return config.Dictionary.SerializeValueOf(Me.Name, config)
            End If
        End If

        ' Renames apply only to one-part names, found by their exact dictionary key.
        If config.RenameDictionary IsNot Nothing AndAlso Me.Partes.Count = 1 AndAlso config.RenameDictionary.ContainsKey(Me.Partes.First) Then
            Return config.RenameDictionary(Me.Partes.First).EncorchetaSiToca()
        End If
        If Me.Partes.Count = 1 And config.TratamientoDeGuids = TratamientoDeGuidsType.Remove Then
            Return Me.Partes.Single.SinGuids.EncorchetaSiToca
        End If

        If config.DevelopExpression AndAlso Me.Objeto IsNot Nothing Then
            Return Me.InfraObjeto().Code(config)
        End If

        ' The fallback always uses SQL Server bracketing, whatever the configured dialect.
        Return Me.PartesEncorchetadas(SqlDialect.SQLServer)
    End Function

    Private _infraObjeto As Expression = Nothing

    Private Function InfraObjeto() As Expression
        If Me._infraObjeto Is Nothing AndAlso Me.Objeto IsNot Nothing Then
            ' The item's definition is wrapped in a one-column SELECT against the catalog. It is
            ' parsed, and the resulting expression is linked to this select and to this
            ' identifier, so that names inside it resolve in the current context.
            Dim sqlAuxiliar = $"SELECT ({Objeto.Definition?.RenreVo}) FROM DATABASE {Me.Catalog.Name.EncorchetaSiToca}"
            Dim selectAux = sqlAuxiliar.ParseSingleSelect(Me.Catalog)
            selectAux.PadreSalto = Me.SelectStm
            _infraObjeto = selectAux.Columns.Single.Expression
            _infraObjeto.Catalog = Me.Catalog
            _infraObjeto.PadreSalto = Me
            ' NumSaltos is checked after the link to this identifier is made. A count above 10 is
            ' reported as a recursive definition.
            If Me.NumSaltos > 10 Then
                Throw New RecursiveException($"La definición del objeto {Me.Objeto.Name.Encorcheta } incluye una llamada recursiva no soportada.")
            End If
        End If
        Return Me._infraObjeto
    End Function

    Public Function IsInQualifyPredicate() As Boolean
        Dim predicado = Me.AscendienteTipo(Of Predicate)
        ' The identifier must sit under a qualify predicate, and that predicate must lie within
        ' HAVING or WHERE.
        If predicado Is Nothing OrElse Not predicado.IsQualifyPredicate Then
            Return False
        End If
        If predicado.AscendienteTipo(Of HavingClause) IsNot Nothing Then
            Return True
        End If
        If predicado.AscendienteTipo(Of WhereClause) IsNot Nothing Then
            Return True
        End If

        Return False
    End Function

    Private Function SqlColumna(config As Config) As String
        Dim _column = Me.Column()
        Dim estilo = config.ActualDialect
        ' The first matching case wins. Inside a calculated column, a plain column is referenced
        ' by its alias, while a calculated one is inlined in parentheses.
        If Me.EstaEnColumnaCalculada AndAlso Not _column.IsCalculatedOrComputed Then
            Return _column.AliasEncorchetado(estilo)
        End If
        If Me.EstaEnColumnaCalculada Then
            Return $"({_column.ExpresionEnComun(config)})"
        End If
        If Me.EstaEnClausulaHaving() AndAlso _column.ContainsOver Then
            Return _column.AliasEncorchetado(estilo)
        End If
        If Me.AscendienteTipo(Of TopStm) IsNot Nothing Then
            Return _column.AliasEncorchetado(estilo)
        End If
        If Me.IsInQualifyPredicate Then
            Return _column.AliasEncorchetado(estilo)
        End If
        If EstaEnCell() Then
            Return _column.AliasEncorchetado(estilo)
        End If
        ' In HAVING, the column's expression is inlined unless the HAVING item that holds this
        ' identifier is a Calculate. In that case only non-calculated columns fall back to their
        ' alias.
        If Me.EstaEnClausulaHaving() AndAlso Not Me.EstaEnSearchItemConCalculates() Then
            Return _column.ExpresionEnComun(config)
        End If
        If Me.EstaEnClausulaHaving() AndAlso Not _column.IsCalculated Then
            Return _column.AliasEncorchetado(estilo)
        End If
        If IsOnOverClause() Then
            Return _column.ExpresionEnComun(config)
        End If
        ' Parentheses are left off only for unary expressions, which keeps operator precedence
        ' when the expression is inlined.
        If _column.Expression.IsUnary Then
            Return $"{_column.SqlExpressionCode(config)}"
        End If
        Return $"({_column.SqlExpressionCode(config)})"
    End Function

    Private Function IsOnQualifyClause() As Boolean
        Return Me.AscendienteTipo(Of QualifyClause) IsNot Nothing
    End Function

    Private Function IsOnOverClause() As Boolean
        Dim windowClause = Me.AscendienteTipo(Of OverWindowClause)

        If windowClause Is Nothing Then Return False
        ' Window arguments of an OVER clause do not count as being inside it.
        Return Not windowClause.IsWindowArgument
    End Function

    ''' <summary>
    ''' These lambdas capture Me and are called with ().
    ''' </summary>
    Private EstaEnClausulaHaving As Func(Of Boolean) = Function() Me.SelectStm IsNot Nothing AndAlso Me.SelectStm.Having IsNot Nothing AndAlso Me.SelectStm.Having.Contains(Me)
    ''' <summary>
    ''' Single throws unless exactly one HAVING item contains this identifier.
    ''' </summary>
    Private EstaEnSearchItemConCalculates As Func(Of Boolean) = Function() Me.EstaEnClausulaHaving() AndAlso Me.SelectStm.Having.Items.Where(Function(i) i.Contains(Me)).Single.EsCalculate()
    Private Function EstaEnCell() As Boolean
        Return Me.AscendienteTipo(Of Cell) IsNot Nothing
    End Function

    Private Function EstaEnColumnaCalculada() As Boolean
        Dim fuente = Me.ColumnSource
        Return fuente IsNot Nothing AndAlso fuente.IsCalculatedOrComputed
    End Function

    Friend Overrides Function Campo() As ITableColumn
        If EsIdentificadorDeCampo() Then
            ' The table is the second-to-last part and the column is the last part.
            Dim nombreTabla = Me.Partes.Penultimo()
            Dim tabla As ITable = Nothing
            If Me.Catalog IsNot Nothing Then
                tabla = IdentifierValue.BuscarTabla(Me.Catalog, nombreTabla)
                ' A missing table is an error unless the catalog is a FromClause.
                If tabla Is Nothing And Not TypeOf (Me.Catalog) Is FromClause Then
                    Throw New TableNotFoundException(nombreTabla)
                End If
            Else
                ' With no catalog, only a ColumnName gets a placeholder table named and aliased
                ' after the table part.
                If TypeOf Me Is ColumnName Then
                    tabla = New Table() With {.TableName = nombreTabla, .TableAlias = nombreTabla}
                End If
            End If
            If tabla IsNot Nothing Then
                Return TableColumn.Create(tabla, Me.Partes.Last)
            End If
        End If
        Return Nothing
    End Function

    Public Shared Function BuscarTabla(catalogo As ICatalog, nombreTabla As String) As ITable
        If catalogo Is Nothing Then
            Return Nothing
        End If

        ' The alias is compared ignoring case, in both plain and bracketed form, so "t" matches
        ' "T" or "[T]". Two or more matches are ambiguous.
        Dim werePichaqui As String() = {nombreTabla.ToUpperInvariant, $"[{nombreTabla.ToUpperInvariant}]"}
        Dim hits = catalogo.Tables.EmptyIfNull.Where(Function(t) werePichaqui.Contains(t.TableAlias.ToUpperInvariant)).ToList
        If hits.Count > 1 Then
            Throw New QueryException("Nombre de tabla ambiguo: " + nombreTabla, Nothing)
        End If

        Return hits.SingleOrDefault
    End Function

    Friend Overrides Iterator Function Subexpresiones() As System.Collections.Generic.IEnumerable(Of Expression)
        ' Calling InfraObjeto builds the expanded definition, so tree walks also reach the names
        ' inside business-item definitions.
        If Me.InfraObjeto Is Nothing Then
            Return
        End If
        Yield Me.InfraObjeto()
    End Function


End Class
