''' <summary>
''' Describes a data item: its table, query, schema columns and type.
''' </summary>
Public Interface IDataItem

    Property Table As IIdentifier
    Property Query As ISydadexConsulta
    Property SchemaColumns As IEnumerable(Of ITableColumn)

    Property DataItemType As DataItemType

End Interface
