' Two display sources: one reads rows from a JSON endpoint, the other runs a parsed SQL statement.
' Both constructors set the panel type and seed Appearance.Columns from the source's shape, and
' ExecuteQuery then returns a DataTable.
Imports System.Text.Json
Imports Sydadex.Sql

<SDL("DISPLAY SOURCE JSON ENDPOINT")>
Public Class DisplaySourceJsonEndpoint
    Inherits DisplaySourceBase

    Public Property EndpointUrl As Uri
    Public Property RowsPath As String
    Public Property ColumnsPath As String = "*"

    Public Sub New()
    End Sub

    Public Sub New(endpointUrl As Uri, type As PanelType)
        Appearance.PanelType = type
        Me.EndpointUrl = endpointUrl
        ' The endpoint is fetched at construction, and columns come from the properties of the
        ' first row path found from the root.
        Dim json = Me.EndpointUrl.JsonDeserialize(Of JsonElement)()
        Dim rowPaths = ExtensionesDeJsonElement.RowsPaths({json}, String.Empty)
        If Not rowPaths.IsNullOrEmpty Then
            For Each nodeProp As JsonProperty In rowPaths.FirstOrDefault.Element.Properties.EmptyIfNull
                ' A column is a measure only when the property's scalar value has a numeric type,
                ' and a null value yields False.
                Appearance.Columns.Add(New DisplayColumn With {.Alias = nodeProp.Name.UndoCamelCase, .FieldName = nodeProp.Name, .IsMeasure = (nodeProp.Value.GetScalarValueOrJsonString?.GetType().IsNumericType).ByDefaultFalse})
            Next
        End If
    End Sub

    Public Overrides Function ExecuteQuery(predicatesRenreVo As IEnumerable(Of String), engine As EngineContext) As DataTable
        Dim predicatesSelected = predicatesRenreVo.Select(Function(sel) New PredicateSelectedRow(sel, Nothing))
        ' The endpoint is fetched again on every call and flattened using ColumnsPath.
        Return EndpointUrl.JsonDeserialize(Of JsonElement).ToDataTable(String.Empty, ColumnsPath)
    End Function

End Class

<SDL("DISPLAY SOURCE SQL")>
Public Class DisplaySourceSql
    Inherits DisplaySourceBase

    Public Property Sql As IQueryStatement

    Public Sub New()
    End Sub

    Public Sub New(renrevo As String, type As PanelType)
        Appearance.PanelType = type
        Sql = renrevo.ToQueryStatement
        ' Each statement column's alias becomes the field name, with a de-camel-cased copy as the
        ' display alias.
        Sql.Columns.ForEach(Sub(col As ISydadexColumn) Appearance.Columns.Add(New DisplayColumn With {.FieldName = col.Alias, .Alias = col.Alias.UndoCamelCase}))
    End Sub

    Public Overrides Function ExecuteQuery(predicatesRenreVo As IEnumerable(Of String), engine As EngineContext) As DataTable
        Return engine.Connection.ExecuteQuery(Sql, engine)
    End Function

End Class
