''' <summary>
''' Pairs a table identifier with the query that fills it, and renders them as a named subquery: the
''' identifier's full name, then AS, then the query's code passed through Tabulado inside
''' parentheses. The query is also stored in a private field that only rendering reads, so setting
''' Query later does not change the output. The first constructor sets no table name, which
''' DataCollection supplies.
''' </summary>
Friend Class DataItem
    Inherits ScriptNode
    Implements IDataItem

    Friend Sub New(query As IQueryStatement, collectionType As DataItemType)
        Me.Table = Nothing
        Me.Query = query
        Me.UnionStm = query
        Me.DataItemType = collectionType
    End Sub

    Friend Sub New(id As IIdentifier, query As IQueryStatement)
        Me.Table = id
        Me.Query = query
        Me.UnionStm = query
    End Sub

    Private UnionStm As IQueryStatement

    Public Property Table As IIdentifier Implements IDataItem.Table


    Public Property Query As ISydadexConsulta Implements IDataItem.Query

    Public Property SchemaColumns As IEnumerable(Of ITableColumn) Implements IDataItem.SchemaColumns

    Public Property DataItemType As DataItemType = DataItemType.DataTable Implements IDataItem.DataItemType


    Friend Overrides Function Code(Config As Config) As SqlString
        Dim SQL As New Text.StringBuilder

        SQL.AppendLine($"{Table.FullName} AS (")
        SQL.AppendLine(UnionStm.Code(Config).Tabulado)
        SQL.Append(")")

        Return SQL.ToString
    End Function


End Class
