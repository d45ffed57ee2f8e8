' Runs query statements either through their named catalog or through the engine connection, and
' reads result columns for typing and schema output. A statement counts as a catalog query only
' when it is an ICronoConsulta that reports IsCatalogQuery. Such a statement is resolved by
' CatalogName against the engine's catalogs. Column metadata comes from a schema-only execution,
' or for ICronoConsulta from ColumnInfo, which feeds the TypeScript and JSON Schema renderings.
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql
Imports System.Data
Imports System.Text.Json.Nodes

Public Module ExtensionesDeQueryStatement

    <Extension> Public Function IsFromCatalog(query As IQueryStatement) As Boolean
        Return TypeOf query Is ICronoConsulta AndAlso query.Cast(Of ICronoConsulta).IsCatalogQuery()
    End Function

    <Extension> Public Function GetCatalog(query As IQueryStatement, engine As EngineContext) As ICommonCatalog
        Dim catalogName = TryCast(query, ICronoConsulta)?.CatalogName
        Return engine?.Catalogs.EmptyIfNull.GetCatalogByName(catalogName)
    End Function

    <Extension> Public Function AddSelectTop(stm As IQueryStatement, engine As EngineContext, Optional ignoreMaxRowsLimit As Boolean = False) As IQueryStatement
        ' A null MaxRows counts as zero, and a limit of zero or less leaves the statement
        ' unchanged.
        Dim max = engine.MaxRows.ZeroIfNull
        If ignoreMaxRowsLimit = False AndAlso max > 0 Then
            ' One row beyond the limit is requested; for example, MaxRows 100 becomes
            ' TrySelectTop(101). The new statement gets the original Description copied over.
            Dim newstm = stm.TrySelectTop(max + 1)
            newstm.Description = stm.Description
            Return newstm
        Else
            Return stm
        End If
    End Function

    <Extension> Public Function ExecuteQuery(query As IQueryStatement, engine As EngineContext) As DataTable
        If query.IsFromCatalog Then
            Dim catalog = GetCatalog(query, engine)
            Dim action = New QueryExecutionAction(catalog, query)
            ' Catalog statements run through a QueryExecutionAction on that catalog, and all other
            ' statements run directly on the engine connection.
            Return catalog.ExecuteQuery(action, engine)
        End If
        Return engine.Connection.ExecuteQuery(query, engine)
    End Function

    <Extension> Public Function ExecuteQueryReturningAllRows(query As IQueryStatement, engine As EngineContext) As DataTable
        ' Both paths set IgnoreMaxRowsLimit, so unlike ExecuteQuery neither one is capped by
        ' MaxRows.
        Dim ignoreMaxRowsLimit = True
        If query.IsFromCatalog Then
            Dim catalog = GetCatalog(query, engine)
            Dim action = New QueryExecutionAction(catalog, query) With {.IgnoreMaxRowsLimit = ignoreMaxRowsLimit}
            Return catalog.ExecuteQuery(action, engine)
        End If
        Dim source = engine.Connection
        Dim action1 = New QueryExecutionAction(source, query) With {.IgnoreMaxRowsLimit = ignoreMaxRowsLimit}
        Return action1.ExecuteQuery(engine)
    End Function

    <Extension> Public Function TryGetColumns(query As IQueryStatement, context As TranspileContext) As IEnumerable(Of IColumn)
        Try
            Return query.GetColumns(context)
        Catch ex As Exception
            ' Any failure while reading columns is logged as an important warning and turned into
            ' Nothing, so callers must handle a null result.
            context.Logger.WriteImportantWarning(ex.Message)
            Return Nothing
        End Try
    End Function

    <Extension> Public Function GetColumns(query As IQueryStatement, context As TranspileContext) As IEnumerable(Of IColumn)
        Dim source = context.Connection
        Dim dt = source.ExecuteQuerySchemaOnly(query, context.EngineContext)
        ' Each schema row becomes a SchemaColumn in the connection's dialect, and an empty schema
        ' yields Nothing.
        Return dt?.DataRows.Select(Function(dr) New SchemaColumn(dr, source.Dialect)).NullIfEmpty
    End Function

    <Extension> Public Function GetColumnsInfos(query As IQueryStatement, context As TranspileContext) As List(Of ColumnInfo)
        Dim cQuery = query.TryCast(Of ICronoConsulta)
        ' Only ICronoConsulta statements carry column infos, and any other statement gives
        ' Nothing.
        If cQuery Is Nothing Then Return Nothing
        Return cQuery.GetColumnsInfos(context)
    End Function

    <Extension> Public Function TypescriptType(query As IQueryStatement, context As TranspileContext) As String
        Dim l = query.GetColumnsInfos(context)
        ' Each column becomes a "name: type" line, joined by JoinCommaLines and indented inside
        ' braces, for example "{", then indented "Id: number", then "}".
        Dim prop = l.Select(Function(column) $"{column.Name}: {column.TypescriptType}")
        Dim sb = New Text.StringBuilder
        sb.AppendLine("{")
        sb.AppendLine(prop.JoinCommaLines.Tabulado)
        sb.Append("}")
        Return sb.ToString
    End Function

    <Extension> Public Function JsonSchemaObject(query As IQueryStatement, context As TranspileContext) As JsonObject
        Dim rootObj = New JsonObject
        ' The shape is {"type":"object","properties":{...}}, with one entry per column name
        ' holding that column's own schema object.
        rootObj("type") = "object"
        Dim obj = New JsonObject
        For Each colInfo In query.GetColumnsInfos(context)
            obj(colInfo.Name) = colInfo.JsonSchemaObject
        Next
        rootObj("properties") = obj
        Return rootObj
    End Function

End Module
