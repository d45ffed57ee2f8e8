' Renders a table reference, optionally with call parameters, a column list and a filter, as SQL
' for either RenreVo output or a target dialect. Code picks the path: RenreVo output appends
' columns and filter to the plain reference, while other output either returns BaseQuery alone or
' writes a RenreVo SELECT around the reference and transpiles that text for the caller's context.
' BaseQuery decides whether the reference stays a name or becomes SQL, using IsCronoView and, for
' names in CronoViewNames, the shared GetSql, which maps each name to embedded SQL, CSV data,
' language word lists or an Active Directory reader.
Imports Sydadex.Sql.Utils

''' <summary>
''' A table reference with optional parameters, column list and filter. Built-in Crono views
''' expand into their own SQL only for non-RenreVo output.
''' </summary>
Friend Class TableFilteredResultSet
       Inherits ResultSet

       Friend ReadOnly TableIdentifier As TableName
       ''' <summary>
       ''' Call arguments written after the table name. Nothing means no parentheses are rendered,
       ''' while an empty list still renders "()". GetSql also receives it, and the Active Directory
       ''' views read its first item as a filter.
       ''' </summary>
       Private ReadOnly ExpressionList As ExpressionList
       Friend ReadOnly TableFilter As TableFilter
       Friend ReadOnly TableColumns As TableColumns

       ''' <summary>
       ''' Names treated as built-in views when the reference has no schema. Each entry has a
       ''' matching branch in GetSql, so a new name needs a new branch there or GetSql throws
       ''' NotExpectedException.
       ''' </summary>
       Friend Shared ReadOnly CronoViewNames As StringList = New StringList(New String() {
           "Crono$CronoViews" _
           , "Crono$Dates" _
           , "Crono$Schemas" _
           , "Crono$Databases" _
           , "Crono$Tables" _
           , "Crono$Columns" _
           , "Crono$AnsiColumns" _
           , "Crono$Procedures" _
           , "Crono$Routines" _
           , "Crono$Parameters" _
           , "Crono$Constraints" _
           , "Crono$ConstraintsColumns" _
           , "Crono$Indexes" _
           , "Crono$AnsiForeignKeys" _
           , "Crono$ForeignKeys" _
           , "Crono$IndexColumns" _
           , "Crono$Weeks" _
           , "Crono$Countries" _
           , "Crono$SpanishRegions" _
           , "Crono$SpanishProvinces" _
           , "Crono$SpanishCities" _
           , "Crono$Months" _
           , "Crono$CronoFunctions" _
           , "Crono$Functions" _
           , "Crono$Keywords" _
           , "Crono$SqlFunctions" _
           , "Crono$UnicodeTable" _
           , "Crono$ProcedureExtendedProperties" _
           , "Crono$TableExtendedProperties" _
           , "Crono$ColumnExtendedProperties" _
           , "Crono$DatabaseExtendedProperties" _
           , "Crono$TimeZones" _
           , "Crono$ActiveDirectoryUsers" _
           , "Crono$ActiveDirectoryGroups" _
           , "Crono$ActiveDirectoryMyGroups" _
           , "Crono$ActiveDirectoryGroupsOf"
       })

	Public Sub New(ByVal tableName As TableName, ByVal parameters As ExpressionList, ByVal columns As TableColumns, ByVal filter As TableFilter)
		MyBase.New()
		Me.TableIdentifier = tableName
		Me.ExpressionList = parameters
		Me.TableColumns = columns
		Me.TableFilter = filter
	End Sub

#Region "Code"

	''' <summary>
	''' Writes the identifier's own code and, when parameters exist, each parameter's code joined by
	''' commas inside parentheses. For example, an identifier rendering as f with parameters 1 and 2
	''' gives f(1,2).
	''' </summary>
	Private Function TableName(ByVal config As Config) As String
		Dim sb As New System.Text.StringBuilder
		sb.Append(TableIdentifier.Code(config))
		If Me.ExpressionList IsNot Nothing Then
			sb.Append("(")
			Dim parameters As IEnumerable(Of SqlString) = From e In Me.ExpressionList.Items
														  Select e.Code(config)

			sb.Append(String.Join(",", parameters))
			sb.Append(")")
		End If
		Return sb.ToString()
	End Function

	''' <summary>
	''' RenreVo output keeps the reference as written, followed by columns and filter. Other
	''' dialects get the bare base query when there are no columns and no filter. Otherwise a
	''' RenreVo SELECT is built and transpiled for the target context.
	''' </summary>
	Friend Overrides Function Code(ByVal config As Config) As SqlString
		' For RenreVo config, BaseQuery returns the plain reference, so no Crono view expands on
		' this path.
		If config.IsRenreVo Then
			Dim query As SqlString = BaseQuery(config)
			If Me.TableColumns IsNot Nothing Then
				query += Me.TableColumns.Code(config)
			End If
               If Me.TableFilter IsNot Nothing Then
                   query += Me.TableFilter.Code(config)
               End If
               Return query.EnUnaLinea
           Else
			' With neither columns nor filter, no SELECT wrapper is needed, and the result is
			' whatever BaseQuery produces: the name or the expanded view SQL.
			If Me.TableColumns Is Nothing And Me.TableFilter Is Nothing Then
				Return BaseQuery(config)
			Else
                   ' Reparsing final Sql needs a specific dialect
				Dim c As New Config With {.OutputType = CodeType.RenreVo}
				Dim sb As New Text.StringBuilder
                   ' A filter with no column list gives SELECT * FROM name WHERE ..., because
                   ' ColumnsRenreVo falls back to *.
                   sb.AppendLine($"SELECT {ColumnsRenreVo(c)}")
                   sb.AppendLine($"FROM {TableName(c)}")
                   ' A filter without a predicate adds no WHERE line.
                   Dim a = TableFilter?.Predicate
                   If a IsNot Nothing Then
                       sb.AppendLine($"WHERE {a.Code(c)}")
                   End If
                   Dim ret = sb.ToString.Transpile(config.Context).JoinSpacedLines
                   If Not Me.IsCronoView Then
                       ' A veces, las vistas de Crono devuelven varias séntencias Sql que no se pueden envolver en un
                       ' subselect
                       ret = ret.EnUnaLinea
                   End If
                   ' The transpiled query is wrapped in parentheses so it takes the place of the
                   ' plain reference, e.g. (SELECT a FROM t WHERE a > 1).
                   Return ret.Entreparentesis()
			End If
		End If
       End Function

       ''' <summary>
       ''' A null TableColumns, or a column code of Nothing, gives *. With OptionalAdd, the table's
       ''' own columns come first: the reference text is split on dots outside brackets, and its
       ''' last part, passed through EncorchetaSiToca, qualifies *. So dbo.Orders with column list x
       ''' gives a prefix built from Orders, followed by x.
       ''' </summary>
       Private Function ColumnsRenreVo(config As Config) As String
           Dim s = Me.TableColumns?.Columns.Code(config)
           If s Is Nothing Then
               Return "*"
           ElseIf Me.TableColumns.OptionalAdd Then
               ' Called from Code with the RenreVo config, BaseQuery returns the reference as
               ' written, not view SQL.
               Dim table As String = BaseQuery(config).ToString.DividePorPuntosConsiderandoCorchetes.Last.EncorchetaSiToca
               Return $"{table}.*,{s}"
           Else
               Return s
           End If
       End Function

	''' <summary>
	''' Especifica el nombre de tabla por defecto para cuando esta función no pueda determinar con claridad el
	''' alias de tabla para indexar el resultado en el diccionario de filas,
	''' que es típicamente el caso cuando la tabla no tiene un alias expreso en la consulta.
	''' Devuelve el nombre de la tabla sin alias y el nombre de la tabla sin schema si este existe.
	''' </summary>
	Public Overrides ReadOnly Property DefaultTableAlias() As String
		Get
			' BaseQuery passes this value to GetSql as the view name, so changing it changes which
			' Crono view is produced.
			Return Me.TableIdentifier.Name
		End Get
	End Property

       Public Overrides Function IsCronoView() As Boolean
           ' AndAlso binds tighter than OrElse, so this reads (no schema AndAlso name in
           ' CronoViewNames) OrElse CronoViewType() IsNot Nothing. A schema-qualified name counts
           ' as a view only through the second test.
           Return Me.TableIdentifier.Schema.IsNullOrEmpty AndAlso
                  CronoViewNames.Contains(Me.TableIdentifier.Name) OrElse CronoViewType() IsNot Nothing
       End Function

       ''' <summary>
       ''' RenreVo output and ordinary tables render the reference itself. Only Crono views in
       ''' other dialects become parenthesised SQL from GetSql.
       ''' </summary>
       Private Function BaseQuery(ByVal config As Config) As SqlString
           Dim tableAlias As String = Me.DefaultTableAlias
           If config.IsRenreVo Then
               Return TableName(config)
           Else
               ' CronoViewType is checked before the name list, so a reference matching both is
               ' rendered by CronoViewSql and never reaches GetSql.
               If Not IsCronoView() Then
                   Return TableName(config)
               ElseIf CronoViewType() IsNot Nothing Then
                   Return CronoViewSql(CronoViewType(), config)
               Else
                   ' GetSql receives only the dialect, not the whole config, and its result is
                   ' parenthesised here.
                   Dim sql As SqlString = GetSql(tableAlias, Me.ExpressionList, config.Dialect)
                   Return Parenthesis(sql)
               End If
           End If
       End Function

       ''' <summary>
       ''' Compares the name with each known view through EsEquivalente in turn. Most branches
       ''' transpile embedded SQL for the dialect through parseOptions, but the CSV branches call
       ''' CsvToSql without it, so the dialect does not reach them.
       ''' </summary>
       Public Shared Function GetSql(cronoViewName As String, params As ExpressionList, dialect As SqlDialect) As SqlString
           Dim parseOptions As New ParseOptions() With {
               .SqlDialect = dialect
           }

           Dim s As String
           If cronoViewName.EsEquivalente("Crono$CronoViews") Then
               ' Lists every name in CronoViewNames, Crono$CronoViews included, as single-quoted
               ' items inside COLUMN(...), then transpiles that statement for the dialect.
               s = String.Format("SELECT * FROM COLUMN({0})", String.Join(",", CronoViewNames.Select(Function(t) t.EntrecomillaSimple & "CronoViewName"))).TranspileSingle(parseOptions)
           ElseIf cronoViewName.EsEquivalente("Crono$Dates") Then
               s = EmbeddedResources.Dates.TranspileSingle(parseOptions)
           ElseIf cronoViewName.EsEquivalente("Crono$Databases") Then
               s = EmbeddedResources.Databases.TranspileSingle(parseOptions)
           ElseIf cronoViewName.EsEquivalente("Crono$Schemas") Then
               s = EmbeddedResources.Schemas.TranspileSingle(parseOptions)
           ElseIf cronoViewName.EsEquivalente("Crono$Tables") Then
               s = EmbeddedResources.Tables.TranspileSingle(parseOptions)
           ElseIf cronoViewName.EsEquivalente("Crono$Columns") Then
               s = EmbeddedResources.Columns.TranspileSingle(parseOptions)
           ElseIf cronoViewName.EsEquivalente("Crono$AnsiColumns") Then
               s = EmbeddedResources.AnsiColumns.TranspileSingle(parseOptions)
           ElseIf cronoViewName.EsEquivalente("Crono$Weeks") Then
               s = EmbeddedResources.Weeks.TranspileSingle(parseOptions)
           ElseIf cronoViewName.EsEquivalente("Crono$Indexes") Then
               s = EmbeddedResources.Indexes.TranspileSingle(parseOptions)
           ElseIf cronoViewName.EsEquivalente("Crono$IndexColumns") Then
               s = EmbeddedResources.IndexColumns.TranspileSingle(parseOptions)
           ElseIf cronoViewName.EsEquivalente("Crono$ForeignKeys") Then
               s = EmbeddedResources.ForeignKeys.TranspileSingle(parseOptions)
           ElseIf cronoViewName.EsEquivalente("Crono$AnsiForeignKeys") Then
               s = EmbeddedResources.AnsiForeignKeys.TranspileSingle(parseOptions)
           ElseIf cronoViewName.EsEquivalente("Crono$Constraints") Then
               s = EmbeddedResources.Constraints.TranspileSingle(parseOptions)
           ElseIf cronoViewName.EsEquivalente("Crono$Procedures") Then
               s = EmbeddedResources.Procedures.TranspileSingle(parseOptions)
           ElseIf cronoViewName.EsEquivalente("Crono$Routines") Then
               s = EmbeddedResources.Routines.TranspileSingle(parseOptions)
           ElseIf cronoViewName.EsEquivalente("Crono$Parameters") Then
               s = EmbeddedResources.Parameters.TranspileSingle(parseOptions)
           ElseIf cronoViewName.EsEquivalente("Crono$ProcedureExtendedProperties") Then
               s = EmbeddedResources.ProcedureExtendedProperties.TranspileSingle(parseOptions)
           ElseIf cronoViewName.EsEquivalente("Crono$ConstraintsColumns") Then
               s = EmbeddedResources.ConstraintsColumns.TranspileSingle(parseOptions)
           ElseIf cronoViewName.EsEquivalente("Crono$Countries") Then
               s = EmbeddedResources.Countries.CsvToSql()
           ElseIf cronoViewName.EsEquivalente("Crono$SpanishRegions") Then
               s = EmbeddedResources.SpanishRegions.CsvToSql()
           ElseIf cronoViewName.EsEquivalente("Crono$SpanishProvinces") Then
               s = EmbeddedResources.SpanishProvinces.CsvToSql()
           ElseIf cronoViewName.EsEquivalente("Crono$SpanishCities") Then
               s = EmbeddedResources.SpanishCities.CsvToSql()
           ElseIf cronoViewName.EsEquivalente("Crono$Months") Then
               s = EmbeddedResources.Months.CsvToSql()
           ElseIf cronoViewName.EsEquivalente("Crono$SqlFunctions") Then
               s = EmbeddedResources.SqlFunctions.CsvToSql()
           ElseIf cronoViewName.EsEquivalente("Crono$DatabaseExtendedProperties") Then
               s = EmbeddedResources.DatabaseExtendedProperties.TranspileSingle(parseOptions)
           ElseIf cronoViewName.EsEquivalente("Crono$TableExtendedProperties") Then
               s = EmbeddedResources.TableExtendedProperties.TranspileSingle(parseOptions)
           ElseIf cronoViewName.EsEquivalente("Crono$ColumnExtendedProperties") Then
               s = EmbeddedResources.ColumnExtendedProperties.TranspileSingle(parseOptions)
           ElseIf cronoViewName.EsEquivalente("Crono$UnicodeTable") Then
               s = EmbeddedResources.UnicodeTable.TranspileSingle(parseOptions)
           ElseIf cronoViewName.EsEquivalente("Crono$TimeZones") Then
               s = EmbeddedResources.WindowsTimeZones.CsvToSql()

           ElseIf cronoViewName.EsEquivalente("Crono$CronoFunctions") Then
               ' Builds a CSV whose header line is Name, followed by one line per function name,
               ' and returns its SQL directly instead of through s.
               Return New String() {"Name"}.Concat(Language.SydadexFunctionNames).JoinLines.CsvToSql

           ElseIf cronoViewName.EsEquivalente("Crono$Functions") Then
               s = EmbeddedResources.Functions.TranspileSingle(parseOptions)

           ElseIf cronoViewName.EsEquivalente("Crono$Keywords") Then
               Return New String() {"Name"}.Concat(Language.SydadexKeywords).JoinLines.CsvToSql
           ElseIf cronoViewName.EsEquivalente("Crono$ActiveDirectoryUsers") Then
               ' Each Active Directory branch gets a reader from CurrentDomain.CreateConcreteType
               ' and turns its result into CSV and then SQL, so these rows are produced when the
               ' SQL is generated.
               Dim reader = CurrentDomain.CreateConcreteType(Of ICronoViewActiveDirectory)
               ' Only the first parameter is evaluated as the filter. With no parameter list or an
               ' empty one, the chain yields Nothing.
               Dim userFilter = params?.FirstOrDefault?.Evaluate
               Return reader.ActiveDirectoryUsers(CStr(userFilter)).ToCsv.CsvToSql
           ElseIf cronoViewName.EsEquivalente("Crono$ActiveDirectoryGroups") Then
               Dim reader = CurrentDomain.CreateConcreteType(Of ICronoViewActiveDirectory)
               Dim groupFilter = params?.FirstOrDefault?.Evaluate
               Return reader.ActiveDirectoryGroups(CStr(groupFilter)).ToCsv.CsvToSql
           ElseIf cronoViewName.EsEquivalente("Crono$ActiveDirectoryMyGroups") Then
               Dim reader = CurrentDomain.CreateConcreteType(Of ICronoViewActiveDirectory)
               ' Takes no filter, so any parameters are ignored.
               Return reader.ActiveDirectoryMyGroups.ToCsv.CsvToSql
           ElseIf cronoViewName.EsEquivalente("Crono$ActiveDirectoryGroupsOf") Then
               Dim reader = CurrentDomain.CreateConcreteType(Of ICronoViewActiveDirectory)
               Dim userFilter = params?.FirstOrDefault?.Evaluate
               Return reader.ActiveDirectoryUserGroups(CStr(userFilter)).ToCsv.CsvToSql
           Else
               Throw New NotExpectedException
           End If
           Return s
       End Function

#End Region

   End Class
