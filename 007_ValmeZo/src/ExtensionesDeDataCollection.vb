' Runs JSON statements and also describes their output, as HTTP responses, JSON nodes, TypeScript
' type text and JSON-schema objects. A dataset statement is handled item by item, each under its
' name. A data item either runs its one query or, when some columns carry nested JSON data, runs a
' series of queries and links the resulting tables with DataRelations on growing prefixes of
' leading columns. Variable declares built from a JSON item are saved into the transpile context
' after the schema columns are precalculated, and must be saved before ExecuteJson runs.
Imports System.Data.Common
Imports System.Net
Imports System.Net.Http
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql
Public Module ExtensionesDeDataCollection


    ''' <summary>
    ''' The queue order must follow a depth-first walk of the subquery columns. All tables go into
    ''' one new DataSet so relations can be added between them, then recursion starts at the first
    ''' table with a one-column key over a fresh queue of the rest.
    ''' </summary>
    Private Sub CreateDataRelations(stm As IJsonStatement, tables As Queue(Of DataTable))
        ExtensionesDeDataset.ImportDataTables(New DataSet(), tables)
        CreateDataRelations(stm, tables.First(), New Queue(Of DataTable)(tables.Skip(1)), 1)
    End Sub

Private Sub CreateDataRelations(stm As IJsonStatement, currentTable As DataTable, tables As Queue(Of DataTable),
                                pkColumnsCount As Integer)
    ' A statement with no nested JSON columns ends the recursion, and no key is set on its table.
    If Not HasSubQueries(stm) Then
        Return
    End If
    ' Key length equals depth: the root keys on column A; a child is related on its first column
    ' and keyed on (A,B); a grandchild is related on its first two columns.
    Dim pk = currentTable.DataColumns.Take(pkColumnsCount)
    currentTable.SetPrimaryKey(pk)
    For Each c In stm.Cast(Of IJsonDataItem).Query.Columns
        If c.JsonData Is Nothing Then
            Continue For
        End If
        ' Each nested column takes the next table, so fewer tables than nested columns makes
        ' Dequeue throw InvalidOperationException.
        Dim currentJson = tables.Dequeue()
        Dim r = New DataRelation(String.Empty, pk.ToArray(), currentJson.DataColumns.Take(pkColumnsCount).ToArray())
        currentTable.DataSet.Relations.Add(r)
        ' The parent column named by the alias records the child item type and the relation that
        ' reaches its child rows.
        Dim column = currentTable.GetColumnByName(c.Alias)
        column.SetExtendedProperty(TableExtendeProperties.JsonDataType, c.JsonData.DataItemType)
        column.SetExtendedProperty(TableExtendeProperties.JsonData, r)
        ' The same queue is passed down, so a nested item's own tables are taken before those of
        ' the next sibling column.
        CreateDataRelations(c.JsonData, currentJson, tables, pkColumnsCount + 1)
    Next
End Sub

<Extension()>
Public Function GetStatementResponseMessage(dataitem As IJsonDataItem, context As TranspileContext) As HttpResponseMessage
    ' Only flat queries are allowed: one row gives a response built from that row, no rows gives a
    ' NotFound text response, and several rows throw.
    If HasSubQueries(dataitem) Then
        Throw New SydadexException(Language.Literals.AGetStatementCannotContainSubqueries)
    End If
    Dim data = ExecuteQuery(dataitem.Query, context).DataRows
    If data.Count > 1 Then
        Throw New SydadexException(Language.Literals.CannotCreateASingleObjectBecauseTheQueryReturnsMultipleRows)
    End If
    If data.Count = 0 Then
        Return System.Net.HttpStatusCode.NotFound.ToTextResponseMessage()
    End If
    Return data.Single().ToHttpResponseMessage()
End Function

'<summary>
'  Returns a JSON of the data collection
'</summary>
<Extension()>
Public Function ExecuteJson(stm As IJsonStatement, engine As EngineContext) As Text.Json.Nodes.JsonNode
    ' Builds a fresh context that uses the engine's own connection.
    Dim ctx = New TranspileContext() With {.EngineContext = engine, .Connection = engine.Connection}
    Return stm.ExecuteJson(ctx)
End Function


<Extension()>
Public Function ExecuteJson(stm As IJsonStatement, context As TranspileContext) As Text.Json.Nodes.JsonNode
    ' A dataset becomes a JSON object with one property per item, keyed by the item name after
    ' Desencorcheta.
    If stm.DataItemType = DataItemType.Dataset Then
        Dim root = New Text.Json.Nodes.JsonObject()
        For Each j In stm.Cast(Of IJsonDataSet).JsonItems
            root(j.Name.Desencorcheta()) = j.ExecuteJson(context)
        Next
        Return root
    Else
        Return ExecuteJson(stm.Cast(Of IJsonDataItem), context)
    End If
End Function

Private Function HasSubQueries(dataitem As IJsonStatement) As Boolean
    ' True when any query column has nested JsonData.
    Return TypeOf dataitem Is IJsonStatement AndAlso dataitem.Cast(Of IJsonDataItem).Query.Columns.Any(Function(c) c.JsonData IsNot Nothing)
End Function

Private Function ExecuteJson(dataitem As IJsonDataItem, context As TranspileContext) As Text.Json.Nodes.JsonNode
    Dim table As DataTable
    If HasSubQueries(dataitem) Then
        Dim qrys = dataitem.Transpile(context).Select(Function(q) q.ToStatement())
        Dim tables = New List(Of DataTable)
        ' The basic queries run in order and their tables are linked by CreateDataRelations; only
        ' the first, root table is converted, and its nested rows are reached through the
        ' relations.
        For Each query In dataitem.BasicRenreVoQueries
            table = ExecuteQuery(query.ToQueryStatement(Nothing), context)
            tables.Add(table)
        Next
        CreateDataRelations(dataitem, New Queue(Of DataTable)(tables))
        table = tables.FirstOrDefault()
    Else
        table = ExecuteQuery(dataitem.Query, context)
    End If
    Return table.DataRows().ToJsonNode(dataitem.DataItemType)
End Function

'<summary>
'  Adds the VirtualStatements to "context", they must be added before calling ExecuteJson
'</summary>
<Extension()>
Public Sub SaveVirtualStatements(dataCollectionSchema As IJsonStatement, item As Text.Json.JsonElement,
                                 context As TranspileContext)
    ' A missing schema or a JSON null item saves nothing.
    If dataCollectionSchema Is Nothing OrElse item.IsValueKindNull Then
        Return
    End If
    ' Schema columns must exist before the declares are built, since GetRenreVoDeclares reads
    ' them.
    dataCollectionSchema.PrecalculateSchemaColumns(context)
    For Each renreVoVariable In dataCollectionSchema.GetRenreVoDeclares(item)
        renreVoVariable.ToStatement().SaveVirtualStatement(context)
    Next
End Sub

<Extension()>
Friend Function IsJsonDataset(stm As IJsonStatement) As Boolean
    Return stm.DataItemType = DataItemType.Dataset
End Function

<Extension()>
Friend Sub PrecalculateSchemaColumns(stm As IJsonStatement, context As TranspileContext)
    If stm.IsJsonDataset() Then
        For Each j In stm.Cast(Of IJsonDataSet).JsonItems
            j.PrecalculateSchemaColumns(context)
        Next
    Else
        Dim dataitem = CType(stm, IJsonDataItem)
        ' Schema columns are computed once and then reused on later calls.
        If dataitem.SchemaColumns Is Nothing Then
            dataitem.SchemaColumns = dataitem.Query.GetColumnsInfos(context)
        End If
    End If
End Sub

<Extension()>
Friend Iterator Function GetRenreVoDeclares(dataCollectionSchema As IJsonStatement,
                                             item As Text.Json.JsonElement) As IEnumerable(Of String)
    ' Only DataRow schemas are supported. A column absent from the item yields no declare, and a
    ' present null becomes DBNull before serialization.
    If dataCollectionSchema.DataItemType = DataItemType.DataRow Then
        Dim dt = CType(dataCollectionSchema, IJsonDataItem)
        For Each column As ColumnInfo In dt.SchemaColumns
            Dim colName = column.Name
            If item.ExistsProperty(colName) Then
                Dim colValue = item.GetPropertyIfExistsOfType(column.NetType, colName)
                If colValue Is Nothing Then colValue = DBNull.Value
                Yield $"DECLARE @{colName}={SydadexSerialize(colValue)}".NoTranslate
            End If
        Next
    Else
        Throw New NotImplementedException
    End If
End Function

<Extension()>
Friend Iterator Function DefaultVariables(dataCollectionSchema As IJsonStatement,
                                          context As TranspileContext) As IEnumerable(Of ISqlVariable)
    ' Yields nothing for a null schema or a non-DataRow schema. Otherwise it yields one variable
    ' per schema column holding the type's default value; when that default is Nothing, an empty
    ' string is used.
    If dataCollectionSchema IsNot Nothing AndAlso dataCollectionSchema.DataItemType = DataItemType.DataRow Then
        dataCollectionSchema.PrecalculateSchemaColumns(context)
        Dim dt = CType(dataCollectionSchema, IJsonDataItem)
        Dim vals = New ExpressionDictionary()
        For Each column As ColumnInfo In dt.SchemaColumns
            Dim colValue = column.NetType.DefaultValue()
            If colValue Is Nothing Then colValue = String.Empty
            Yield New SqlVariable(column.Name, SydadexConvert.CreateExpression(colValue))
        Next
    End If
End Function


Private Function GetTypeScriptType(table As IJsonDataItem, context As TranspileContext) As String
    ' A Scalar item takes the first column's type. An Array wraps the row type, so T becomes
    ' "Array<T>", and a DataTable throws here.
    If table.DataItemType = DataItemType.Scalar Then
        Return table.Query.GetColumnsInfos(context).First().TypescriptType
    End If
    Dim type = CType(table.Query, IQueryStatement).TypescriptType(context)
    If table.DataItemType = DataItemType.DataRow Then
        Return type
    ElseIf table.DataItemType = DataItemType.Array Then
        Return $"Array<{type}>".NoTranslate
    Else
        Throw New NotImplementedException
    End If
End Function

'<summary>
'  Returns the typescript's description of the statement output.
'</summary>
<Extension()>
Public Function GetTypeScriptType(collection As IJsonStatement, context As TranspileContext) As String
    If Not collection.IsJsonDataset() Then
        Return GetTypeScriptType(collection.Cast(Of IJsonDataItem), context)
    End If
    ' Each item gives a "name: type" line; the lines are joined with commas, indented and wrapped
    ' in braces.
    Dim fields = collection.Cast(Of IJsonDataSet).JsonItems.Select(Function(table) $"{table.Name}: {GetTypeScriptType(table, context)}")
    Dim typescriptType = New Text.StringBuilder()
    typescriptType.AppendLine("{")
    typescriptType.AppendLine(fields.JoinCommaLines.Tabulado())
    typescriptType.Append("}")
    Return typescriptType.ToString()
End Function

Private Function GetJsonSchemaObject(table As IJsonDataItem, context As TranspileContext) As Text.Json.Nodes.JsonObject
    If table.DataItemType = DataItemType.Scalar Then
        Return table.Query.GetColumnsInfos(context).First().JsonSchemaObject()
    End If
    Dim o = CType(table.Query, IQueryStatement).JsonSchemaObject(context)
    If table.DataItemType = DataItemType.DataRow Then
        Return o
    ElseIf table.DataItemType = DataItemType.Array Then
        ' An Array becomes {"type":"array","items":row schema}, while a DataTable returns the row
        ' schema unchanged.
        Return New Text.Json.Nodes.JsonObject() From {{"type", "array"}, {"items", o}}
    ElseIf table.DataItemType = DataItemType.DataTable Then
        Return o
    Else
        Throw New NotImplementedException()
    End If
End Function

'<summary>
'  Returns a JSON with the json-schema description of the statement output.
'</summary>
<Extension()>
Public Function GetJsonSchemaObject(collection As IJsonStatement, context As TranspileContext) As Text.Json.Nodes.JsonObject
    If Not collection.IsJsonDataset Then
        Return GetJsonSchemaObject(collection.Cast(Of IJsonDataItem), context)
    End If
    ' Properties use the raw item names, whereas ExecuteJson keys its output by the names after
    ' Desencorcheta.
    Dim root = New Text.Json.Nodes.JsonObject()
    Dim o = New Text.Json.Nodes.JsonObject()
    For Each table In collection.Cast(Of IJsonDataSet).JsonItems
        o(table.Name) = table.GetJsonSchemaObject(context)
    Next
    root("type") = "object"
    root("properties") = o
    Return root
End Function

Private Function ExecuteQuery(query As IQueryStatement, context As TranspileContext) As DataTable
    Dim engine = CType(context.EngineContext, EngineContext)
    ' Catalog queries run on the engine itself; all other queries run through the context's
    ' connection.
    If query.IsFromCatalog Then
        Return query.ExecuteQuery(engine)
    End If
    Return context.Connection.ExecuteQuery(query, engine)
End Function

End Module
