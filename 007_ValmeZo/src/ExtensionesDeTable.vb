' Extension helpers over catalog tables, their columns and result sets. Join helpers walk the
' catalog's join graph from a table, and equivalence helpers compare tables and columns by name,
' alias or subquery text. The SQL builders emit DELETE, UPDATE, INSERT, ALTER and CREATE TABLE
' text. The primary-key variants first query the catalog for the one row a predicate matches, then
' rebuild the predicate from that row's key values. CreateOrAlterTableAsQuery reads the live table
' structure and chooses between CreateTableAsQuery and an alter script. The DataTable helpers
' render rows as Markdown, HTML or dictionaries, using default number formats chosen from column
' type and name.
Imports System.Data
Imports System.Linq.Expressions
Imports System.Runtime.CompilerServices
Imports System.Text
Imports System.Xml.Linq
Imports ValmeZo.Language
Imports Sydadex.Sql

Partial Public Module ExtensionesDeTable

    ''' <summary>
    ''' Without primary keys on tabla2, takes tabla2's columns in order and stops at the first one
    ''' tabla1 lacks: columns A,B,C against a tabla1 holding A and C give only A. With primary keys,
    ''' every key that tabla1 also has is kept, with no early stop.
    ''' </summary>
    <Extension>
    Public Function DefaultColumnsUsingForJoinWith(tabla1 As ITable, tabla2 As ITable) As IEnumerable(Of String)
        Dim returnValue = New List(Of String)
        If tabla2.PkColumns.IsNullOrEmpty Then
            For Each key In tabla2.ColumnNames
                If (Not tabla1.ColumnNames.Contains(key)) Then Exit For
                returnValue.Add(key)
            Next
        Else
            For Each pk In tabla2.PkColumns
                If (tabla1.ColumnNames.Contains(pk)) Then returnValue.Add(pk)
            Next
        End If
        Return returnValue
    End Function

    ''' <summary>
    ''' Keeps the joins from this table whose target is tableToFind, or from whose target
    ''' tableToFind can be reached by recursing the same way; FirstOrDefault stops each recursive
    ''' check at the first match.
    ''' </summary>
    <Extension> Public Function JoinsWithPathTo(table As ITable, tableToFind As ITable) As IEnumerable(Of IJoin)
        Return table.Catalog.JoinsFrom(table).Where(Function(join) join.Table2 Is tableToFind OrElse join.Table2.JoinsWithPathTo(tableToFind).FirstOrDefault() IsNot Nothing)
    End Function

    <Extension> Public Function ExistsPathTo(table As ITable, tableToFind As ITable) As Boolean
        ' A table always counts as reaching itself, even with no joins.
        Return table Is tableToFind OrElse table.JoinsWithPathTo(tableToFind).FirstOrDefault() IsNot Nothing
    End Function

    <Extension> Public Function JoinsTree(table As ITable) As IEnumerable(Of IJoin)
        Return table.JoinsTree(New List(Of IJoin))
    End Function

    ''' <summary>
    ''' Depth-first walk in which returnList is both the result and the visited set: a join already
    ''' in the list is not followed again, which also ends loops in the join graph.
    ''' </summary>
    <Extension> Private Function JoinsTree(table As ITable, returnList As List(Of IJoin)) As List(Of IJoin)
        For Each join As IJoin In table.Catalog.JoinsFrom(table)
            If Not returnList.Contains(join) Then
                returnList.Add(join)
                join.Table2.JoinsTree(returnList)
            End If
        Next
        Return returnList
    End Function

    <Extension>
    Public Function EsCampoEquivalente(campo1 As ITableColumn, campo2 As ITableColumn)
        ' Names are compared upper-cased with the invariant culture after EmptyIfNull, so "Id" and
        ' "ID" match; the owning tables must also be equivalent.
        Return campo2.Name.EmptyIfNull().ToUpperInvariant.Equals(campo1.Name.EmptyIfNull().ToUpperInvariant) _
            AndAlso campo2.Table.EsTablaEquivalente(campo1.Table)
    End Function

    <Extension>
    Public Function EsTablaEquivalente(tabla1 As ITable, tabla2 As ITable)
        ' A missing table on either side gives False instead of an exception.
        If tabla1 Is Nothing Or tabla2 Is Nothing Then Return False
        If tabla1.IsSubquery Then
            ' Subquery tables are compared by the RenreVo text of their subqueries; if tabla2 has
            ' no subquery, the null-conditional passes Nothing to the comparison.
            Return tabla1.Subquery.RenreVo().EsEquivalente(tabla2.Subquery?.RenreVo())
        Else
            Return tabla1.TableName.IsTableNameEquivalent(tabla2.TableName())
        End If
    End Function

    <Extension>
    Public Function EsTablaEquivalenteConMismoAlias(tabla1 As ITable, tabla2 As ITable)
        Return tabla1.EsTablaEquivalente(tabla2) AndAlso tabla1.TableAlias.EsEquivalente(tabla2.TableAlias)
    End Function

    <Extension>
    Public Function IsUsingAlias(tabla As ITable) As Boolean
        If tabla.IsSubquery Then Return True
        ' The name is split on dots outside quotes and its last part is compared with the alias:
        ' dbo.Clientes aliased Clientes gives False, aliased c gives True. A subquery always
        ' counts as aliased.
        Return Not tabla.TableName.SplitConsiderandoComillas(".", """""").Last.EsEquivalente(tabla.TableAlias)
    End Function

    <Extension>
    Public Function FullNameWithAlias(tabla As ITable) As String
        If tabla.IsSubquery Then Return $"({Literals.Subquery}) ({tabla.TableAlias})"
        ' Exact Equals, unlike IsUsingAlias: dbo.X aliased X still gives "dbo.X (X)".
        If tabla.TableName.Equals(tabla.TableAlias) Then
            Return tabla.TableAlias
        Else
            Return $"{tabla.TableName} ({tabla.TableAlias})"
        End If
    End Function

    <Extension>
    Public Function ContainsColumn(table As ITable, columnName As String) As Boolean
        Return table.FindColumn(columnName) IsNot Nothing
    End Function

    <Extension>
    Public Function FindColumn(table As ITable, columnName As String) As ITableColumn
        ' The first column whose name EsEquivalente matches is returned, or Nothing when none
        ' does.
        Return (From c In table.TableColumns Where c.Name.EsEquivalente(columnName)).FirstOrDefault
    End Function

    <Extension>
    Function FindForeignKey(detailedTable As ICommonTable, masterTable As ICommonTable) As IForeignKey
        ' A subquery master has no table name to match, so no foreign key is looked up.
        If masterTable.IsSubquery Then Return Nothing
        Return detailedTable.FindForeignKey(masterTable.TableName.ToIdentifier)
    End Function

    <Extension>
    Public Function FindForeignKey(detailedTable As ICommonTable, masterTableName As IIdentifier) As IForeignKey
        If detailedTable.IsSubquery Then Return Nothing
        Return (From fk In detailedTable.ForeignKeys Where fk.ReferencedTableName.ToIdentifier.IsTableNameEquivalent(masterTableName)).FirstOrDefault
    End Function

    <Extension>
    Public Function PrimaryKeyColumns(table As ITable) As IEnumerable(Of ITableColumn)
        ' Each primary-key name is resolved to a column and unresolved names are dropped. If any
        ' were dropped the counts differ and Nothing is returned instead of a partial key:
        ' PkColumns Id,Fecha with only Id found gives Nothing.
        Dim returnList = (From pk In (table?.PkColumns).EmptyIfNull Select table.FindColumn(pk)).SkipNulls.ToList
        Return If(returnList.Count = table.PkColumns.Count, returnList, Nothing)
    End Function

    <Extension>
    Public Function DeleteSentence(table As ITable, predicate As String) As String
        Dim sb As New StringBuilder
        sb.AppendLine($"DELETE FROM {table.TableName}")
        ' With an empty or missing predicate the WHERE line is omitted, so the statement covers
        ' every row of the table.
        If Not predicate.IsNullOrEmpty Then
            sb.AppendLine($"WHERE {predicate}")
        End If
        Return sb.ToString()
    End Function

    <Extension>
    Public Function UpdateSentence(table As ITable, dic As StringDictionary(Of Object), predicate As String) As String
        Dim sb As New StringBuilder
        sb.AppendLine($"UPDATE {table.TableName}")
        sb.AppendLine($"SET")
        ' Each dictionary entry becomes one assignment; the entries are joined one per line with
        ' commas and indented under SET.
        sb.AppendLine((From item In dic Select item.ToAssignationString).JoinCommaLines.Tabulado)
        If Not predicate.IsNullOrEmpty Then
            sb.AppendLine($"WHERE")
            sb.AppendLine(predicate.TabuladoTalCual)
        End If
        Return sb.ToString()
    End Function

    <Extension>
    Public Function InsertSentence(table As ITable, dic As StringDictionary(Of Object)) As String
        Dim sb As New StringBuilder
        ' No column list is written, so values bind by position: the dictionary's order must match
        ' the table's column order. Keys only go in as aliases after each value.
        Dim query = From item In dic Select $"{item.ValueSql} {item.Key.EncorchetaSiToca}"
        InsertSentence = $"INSERT INTO {table.TableName} SELECT {query.JoinComma};"
    End Function

    <Extension>
    Public Function GetPrimaryKeyRow(table As ITable, predicate As String) As DataRow
        ' The catalog must be an ICommonCatalog, or CType throws before any query runs.
        Dim catalog = CType(table.Catalog, ICommonCatalog)
        Dim query As New QueryBuilder(catalog)
        For Each pk In table.PrimaryKeyColumns
            query.AddColumn(pk.Name, pk.FullName, False)
        Next
        ' The query selects only the primary-key columns, filtered by the caller's predicate.
        query.AddPredicate(predicate)
        Dim rows = catalog.ExecuteQuery(query.RenreVo).DataRows
        ' Zero rows and several rows raise different exceptions, so the PK-based delete and update
        ' only proceed when the predicate picks exactly one record.
        If rows.Count = 0 Then Throw New NotExpectedException(Literals.TheRecordToDeleteOrUpdateWasNotFound)
        If rows.Count <> 1 Then Throw New NotExpectedException(Literals.OnlyASingleRecordCanBeDeletedOrUpdated)
        Return rows.Single
    End Function

    <Extension>
    Public Function DeleteRowByItsPrimaryKeySentence(table As ITable, predicate As String) As String
        Dim row = table.GetPrimaryKeyRow(predicate)
        ' The predicate is rebuilt from the located row's key values, so the DELETE is restricted
        ' to that one row's key rather than the caller's predicate.
        Dim newpred = row.ToRenreVoPredicate
        Return table.DeleteSentence(newpred)
    End Function

    <Extension>
    Public Function UpdateRowByItsPrimaryKeySentence(table As ITable, dic As StringDictionary(Of Object), predicate As String) As String
        Dim row = table.GetPrimaryKeyRow(predicate)
        ' Same as the delete path: the UPDATE's WHERE comes from the located row's key values, not
        ' from the caller's predicate.
        Dim newpred = row.ToRenreVoPredicate
        Return table.UpdateSentence(dic, newpred)
    End Function

    <Extension>
    Public Function SQL(column As ITableColumn) As String
        ' Alias and column name each pass through EncorchetaSiToca before being joined with a dot.
        Return $"{column.Table.TableAlias.EncorchetaSiToca}.{column.Name.EncorchetaSiToca}"
    End Function

    <Extension>
    Public Function TryGetTableColumns(table As CommonTable, ds As IDataSource) As IEnumerable(Of String)
        Dim tbl = table.TableName.ToIdentifier
        Try
            ' A table missing from the data source, or any exception during the lookup, both yield
            ' an empty sequence, so callers see no columns in either case.
            If ds.ExistsTable(tbl) Then Return ds.GetTableInfo(tbl, Nothing).Columns.Select(Function(c) c.Name)
            Return {}
        Catch ex As Exception
            Return {}
        End Try
    End Function

    <Extension>
    Public Function ColumnsToDelete(table As CommonTable, ds As IDataSource) As IEnumerable(Of String)
        ' Columns present in the data source but absent from this table definition.
        Return table.TryGetTableColumns(ds).Where(Function(c) Not table.ContainsColumn(c))
    End Function

    <Extension>
    Public Function AddColumnCode(table As CommonTable, column As ICommonTableColumn) As String
        Dim isNull = If(column.IsNullable, "NULL", "NOT NULL")
        Return $"ALTER TABLE {table.TableName} ADD {column.Name.EncorchetaSiToca} {column.DataType} {isNull}"
    End Function

    <Extension>
    Public Function AlterColumnCode(table As CommonTable, column As ICommonTableColumn) As String
        Dim isNull = If(column.IsNullable, "NULL", "NOT NULL")
        Return $"ALTER TABLE {table.TableName} ALTER COLUMN {column.Name.EncorchetaSiToca} {column.DataType} {isNull}"
    End Function

    <Extension>
    Public Function DropForeignKeyCode(table As CommonTable, fk As ForeignKey) As String
        Return $"ALTER TABLE {table.TableName} DROP CONSTRAINT {fk.Name.EncorchetaSiToca}"
    End Function

    <Extension>
    Public Function CreateTableAsQuery(table As IIdentifier, etl As IEtlStatement, columns As IEnumerable(Of IColumn)) As String
        Dim sb As New StringBuilder
        sb.AppendLine($"CREATE TABLE {table.FullName}(")
        Dim columnsList As New List(Of String)
        Dim businessKeys As New List(Of String)
        For Each c In columns
            If c.ComputedExpression IsNot Nothing Then
                Dim computedExpression = c.ComputedExpression.RenreVo
                ' A declared type wraps the expression in a cast, except for SchemaColumn
                ' instances, whose expression is used as is.
                If c.ColumnDataType IsNot Nothing And Not TypeOf (c) Is SchemaColumn Then
                    computedExpression = $"cast({computedExpression} AS {c.ColumnDataType})"
                End If
                ' Computed columns are written as name AS expression, with the name bracketed
                ' directly rather than through EncorchetaSiToca.
                columnsList.Add($"[{c.Name}] AS {computedExpression}")
            ElseIf c.HasDataType Then
                Dim list = New List(Of String) From {c.TypeNullableDefinition()}
                If c.DefaultValue IsNot Nothing Then list.Add(NoTranslate($"DEFAULT {c.DefaultValue}"))
                ' Clauses are appended in a fixed order and joined with spaces: a clustered key
                ' column gives its type definition, then PRIMARY KEY, then CLUSTERED.
                If c.IsPK() Then
                    list.Add("PRIMARY KEY")
                    list.Add(If(c.IsClustered, "CLUSTERED", "NONCLUSTERED"))
                End If
                If c.IsUnique() Or c.IsNonUnique() Then
                    list.Add(If(c.IsUnique(), "UNIQUE", "NONUNIQUE"))
                    If c.IsClustered Then
                        list.Add("CLUSTERED")
                    End If
                End If
                If c.IsFK Then list.Add(c.ForeignKey.RenreVo())
                If c.IsBk Then
                    ' Business-key names are collected here and only emitted as one constraint
                    ' after all columns.
                    businessKeys.Add(c.Name.EncorchetaSiToca)
                End If
                columnsList.Add(list.JoinSpace)
            End If
        Next
        ' The constraint is added as the last entry only when some column is a business key and
        ' the ETL statement asks for it.
        If businessKeys.Count <> 0 And etl.AddBusinessKey Then
            columnsList.Add(BusinessKeyDefinition(table, businessKeys))
        End If
        sb.AppendLine(columnsList.JoinCommaLines.Tabulado())
        sb.AppendLine(")")
        Return sb.ToString
    End Function

    <Extension>
    Public Function BusinessKeyDefinition(table As IIdentifier, bks As IEnumerable(Of IColumn)) As String
        ' An empty or missing list gives Nothing instead of a constraint with no columns.
        If bks.IsNullOrEmpty Then Return Nothing
        Return table.BusinessKeyDefinition(bks.Select(Function(bk) bk.Name.EncorchetaSiToca))
    End Function

    <Extension>
    Public Function BusinessKeyDefinition(table As IIdentifier, bks As IEnumerable(Of String)) As String
        ' The names are joined as given, so callers pass them already bracketed.
        Dim PK = $"CONSTRAINT [{table.TableBusinessKeyName}] UNIQUE ({bks.JoinComma})"
        Return PK
    End Function

    ''' <summary>The load stamps an inserted date (as EtlStatement.InsertedDateColumnName: not TruncateInsert nor UpdateHistory).</summary>
    <Extension>
    Private Function AuditInserts(etl As EtlType) As Boolean
        Return Not etl.IsIn(EtlType.TruncateInsert, EtlType.UpdateHistory)
    End Function

    ''' <summary>The load stamps an updated date (as EtlStatement.UpdatedDateColumnName: not Update, UpdateAll nor UpdateHistory).</summary>
    <Extension>
    Private Function AuditUpdates(etl As EtlType) As Boolean
        Return Not etl.IsIn(EtlType.Update, EtlType.UpdateAll, EtlType.UpdateHistory)
    End Function

    <Extension>
    Private Function AuditDeletes(etl As EtlType) As Boolean
        ' Only OnlyNewAndDeleted loads stamp a deletion date.
        Return etl.IsIn(EtlType.OnlyNewAndDeleted)
    End Function

    <Extension>
    Private Function AuditHistory(etl As EtlType) As Boolean
        ' Only History loads get start and end date columns.
        Return etl = EtlType.History
    End Function

    <Extension>
    Public Function IsSecurityTable(table As ITable) As Boolean
        ' A table that has its own security join is not treated as a security table, even when
        ' other tables point at it.
        If table.SecurityJoin IsNot Nothing Then Return False
        Return Not table.SecuredTables.IsEmpty()
    End Function

    <Extension>
    Public Function SecuredTables(table As ITable) As IEnumerable(Of ITable)
        ' Matches by reference on the target of each table's SecurityJoin; a null table or catalog
        ' gives an empty sequence.
        Return (From t In (table?.Catalog?.Tables).EmptyIfNull Where t.SecurityJoin?.Table2 Is table)
    End Function

    <Extension>
    Public Function MarkdownTable(dt As DataTable) As String
        ' With no rows, only the header and separator are written, with one dash per character of
        ' each name: Id and Name give "| Id | Name |" and "|----|------|".
        If dt.DataRows.Count = 0 Then
            Dim sb As New StringBuilder
            Dim names = dt.ColumnNames()
            Dim dashes = names.Select(Function(name) New String("-"c, name.Length))
            sb.AppendLine($"| {names.Join(" | ")} |")
            sb.AppendLine($"|-{dashes.Join("-|-")}-|")
            Return sb.ToString()
        End If

        Dim dics = New List(Of Dictionary(Of String, String))
        ' Each row becomes a column-name-to-LocalString dictionary, and the list of rows is
        ' rendered by the list overload of MarkdownTable.
        For Each dr In dt.DataRows
            Dim dic = New Dictionary(Of String, String)
            For Each column In dt.DataColumns
                dic.Add(column.ColumnName, dr.LocalString(column))
            Next
            dics.Add(dic)
        Next
        Return dics.MarkdownTable
    End Function

    <Extension>
    Public Function ToList(dt As DataTable) As List(Of Dictionary(Of String, Object))
        Dim result = New List(Of Dictionary(Of String, Object))
        For Each dr In dt.DataRows
            Dim dic = New Dictionary(Of String, Object)
            For Each column In dt.DataColumns
                ' DataTable column names are unique within a table, so Add never meets a duplicate
                ' key here.
                dic.Add(column.ColumnName, dr.GetItem(Of Object)(column))
            Next
            result.Add(dic)
        Next
        Return result
    End Function

    <Extension>
    Public Function ToHtmlTable(dt As DataTable) As XElement
        ' Header cells take their background colour from the entry assembly's HtmlColor.
        Dim colorSQL = EntryAssembly.HtmlColor

        Dim table = New XElement("table")
        ' Table layout is set both through legacy HTML attributes and through CSS styles.
        table.Add(New XAttribute("cellpadding", "3"))
        table.Add(New XAttribute("cellspacing", "0"))
        table.Add(New XAttribute("border", "1"))
        table.Add(New XAttribute("bordercolor", "#000000"))
        table.Add(New XAttribute("rules", "all"))
        table.AddStyle("border-collapse:collapse;border-spacing:0;")
        Dim thead = table.AddElement(New XElement("thead")).AddElement(New XElement("tr"))
        thead.AddStyle("color:#FFFFFF")
        For Each column As DataColumn In dt.DataColumns
            Dim td = thead.AddElement(New XElement("th"))
            ' Right-aligned columns get both the align attribute and a text-align style; other
            ' header cells are marked left, and other body cells get no alignment.
            If column.AlignRight Then
                td.AddAttribute("align", "right")
                td.AddStyle("text-align:right")
            Else
                td.AddAttribute("align", "left")
            End If
            td.AddStyle(NoTranslate($"font-weight:700;background-color:{colorSQL};"))
            td.AddText(column.ColumnName)
        Next
        Dim tbody = table.AddElement(New XElement("tbody"))
        For Each dr As DataRow In dt.DataRows
            Dim tr = tbody.AddElement(New XElement("tr"))
            For Each column As DataColumn In dt.DataColumns
                Dim td = tr.AddElement(New XElement("td"))
                If column.AlignRight Then
                    td.AddAttribute("align", "right")
                    td.AddStyle("text-align:right")
                End If
                td.AddText(dr.LocalString(column))
            Next
        Next
        Return table
    End Function

    <Extension>
    Public Function DxFormat(column As DataColumn) As Dictionary(Of String, Object)
        Return DefaultFormat(column)?.ToDxFormat()
    End Function

    <Extension>
    Public Function DefaultStringFormat(column As DataColumn) As String
        Return DefaultFormat(column)?.DisplayFormat()
    End Function

    <Extension>
    Public Function DefaultFormat(column As DataColumn) As IFormat
        ' Checks run in order, and the first match wins: an explicit StringFormat, then integer
        ' types with 0 decimals, then names with € as currency with 2 decimals, then names with %
        ' as a percentage with 1 decimal, then other numerics with 2 decimals. An integer column
        ' named "Total €" therefore gets NumberFormat(0).
        If column.StringFormat IsNot Nothing Then
            Return column.StringFormat.ToFormat
        ElseIf column.DataType.IsIntegerType Then
            Return New NumberFormat(0)
        ElseIf column.ColumnName.Contains("€") Then
            Return New CurrencyFormat(2)
        ElseIf column.ColumnName.Contains("%") Then
            Return New PercentageFormat(1)
        ElseIf column.DataType.IsNumericType Then
            Return New NumberFormat(2)
        End If
        Return Nothing
    End Function

    <Extension>
    Public Function AliasWithFullName(id As IIdentifier) As String
        ' The last part of the name, split on dots outside brackets, followed by the full name in
        ' parentheses.
        Return $"{id.Name.DividePorPuntosConsiderandoCorchetes().Last()} ({id.FullName})"
    End Function
    <Extension>
    Public Function EmptyDataRow(id As IIdentifier) As DataRow
        Dim dt = id.EmptyDataTable
        Dim dr = dt.NewRow
        ' NewRow only creates a detached row; adding it to Rows attaches it to the table before it
        ' is returned.
        dt.Rows.Add(dr)
        Return dr
    End Function

    <Extension>
    Public Function EmptyDataTable(id As IIdentifier) As DataTable
        Dim dt As New DataTable()
        dt.SetTableName(id)
        Return dt
    End Function

    <Extension>
    Public Function CreateTablesRenreVo(tables As IEnumerable(Of TableInfo)) As String
        Dim returnList As New List(Of String)
        Dim fks = tables.SelectMany(Function(t) t.ForeignKeys).ToList()
        Dim sb As New StringBuilder
        ' The header comment listing the tables and the foreign keys is wrapped between SQL ` and
        ' a closing backtick as the first block.
        sb.AppendLine("SQL `")
        sb.AppendLine("/* ----------------------").AppendLine()
        sb.AppendLine(Literals.ThisScriptCreatesTheFollowingTablesColon).AppendLine()
        sb.AppendLine(tables.Select(Function(t) $" * {t.FullTableName}").JoinLines).AppendLine()
        If Not fks.IsEmpty Then
            sb.AppendLine(Literals.TheirForeignKeyssAreAlsoCreatedColon).AppendLine()
            sb.AppendLine(fks.Select(Function(fk) $" * {fk.ConstraintName}").JoinLines).AppendLine()
        End If
        sb.AppendLine().AppendLine("---------------------- */")
        sb.AppendLine().AppendLine()
        sb.AppendLine("`")
        returnList.Add(sb.ToString())

        ' One create-if-missing statement per distinct schema comes before any table is created.
        Dim schemas = (From t In tables Select t.SchemaName).Distinct()
        For Each schema In schemas
            returnList.Add(schema.ToIdentifier.CreateSchemaIfNotExistsSql())
        Next

        ' The first table's data source is used for all tables. A single MemorizedDb built from
        ' its current database info is reused for each table whose columns are not yet loaded.
        Dim ds = tables.FirstOrDefault()?.DataSource
        If ds IsNot Nothing Then
            Dim db = ds.GetCurrentDbInfo()
            Dim mdb = New MemorizedDb(db)
            For Each t In tables
                If Not t.AreColumnsLoaded Then t.Load(mdb)
                returnList.Add(t.CreateTableRenreVo)
            Next
        Else
            For Each t In tables
                returnList.Add(t.CreateTableRenreVo)
            Next
        End If
        ' Foreign keys are emitted only after every table, so each referenced table is already
        ' created whatever the order of the list.
        For Each fk In fks
            returnList.Add(fk.TableIdentifier.CreateForeignKeyIfNotExistsSql(fk))
        Next
        Return returnList.JoinSpacedLines
    End Function

    <Extension>
    Public Function ToDataTable(table As IJsonDataItem, engine As EngineContext) As DataTable
        Dim returnValue = table.Query.ExecuteQueryReturningAllRows(engine)
        ' The table must also be an IJsonStatement, or CType throws. The DataTable is named after
        ' the Name part of the statement's name identifier.
        returnValue.TableName = CType(table, IJsonStatement).Name.ToIdentifier.Name
        Return returnValue
    End Function

    <Extension>
    Public Function ToDataset(tables As IEnumerable(Of IJsonDataItem), engine As EngineContext) As DataSet
        Dim returnValue As New DataSet
        For Each table In tables
            returnValue.ImportDataTable(ToDataTable(table, engine))
        Next
        Return returnValue
    End Function


    <Extension>
    Public Iterator Function CreateOrAlterTableAsQuery(targetTable As IIdentifier, etl As IEtlStatement, context As TranspileContext) As IEnumerable(Of String)
        Dim ds = context.Connection
        Dim logger = context.Logger()
        If ds IsNot Nothing Then
            Dim table = targetTable.FullName.ApplyReplacements(context.EngineContext.Cast(Of EngineContext)())
            logger?.WriteLine(String.Format(Literals.CheckingTableStructureParameterBetweenParentheses, targetTable.FullName))
            Dim tableInfo = ds.GetTableInfo(targetTable, logger)
            Dim s = etl.Source.Query
            Dim columnsList = ds.TryCreateColumns(etl, context)?.ToList()
            ' Statements are only produced when the replaced name has at most two dotted parts, as
            ' in schema.table, and columns could be derived from the ETL source. A missing table
            ' yields a CREATE script; an existing one yields the alter script, if any.
            If table.DividePorPuntosConsiderandoCorchetes().Count <= 2 AndAlso columnsList IsNot Nothing Then
                If tableInfo Is Nothing Then
                    Dim query = targetTable.CreateTableAsQuery(etl, columnsList)
                    Yield query
                Else
                    Dim query = tableInfo.AlterTableColumnAsQuery(etl, columnsList, context)
                    If query IsNot Nothing Then Yield query
                End If
            End If
        End If
    End Function

    <Extension>
    Public Iterator Function AuditColumns(options As IEtlOptions, etl As EtlType) As IEnumerable(Of String)
        If options IsNot Nothing Then
            If options.InsertedDateColumnName IsNot Nothing AndAlso AuditInserts(etl) Then
                Yield options.InsertedDateColumnName
            End If
            If options.UpdatedDateColumnName IsNot Nothing AndAlso AuditUpdates(etl) Then
                Yield options.UpdatedDateColumnName
            End If
            If options.DeletedDateColumnName IsNot Nothing AndAlso AuditDeletes(etl) Then
                Yield options.DeletedDateColumnName
            End If
            If options.StartDateColumnName IsNot Nothing AndAlso AuditHistory(etl) Then
                Yield options.StartDateColumnName
            End If
            If options.EndDateColumnName IsNot Nothing AndAlso AuditHistory(etl) Then
                Yield options.EndDateColumnName
            End If
        End If
    End Function

End Module
