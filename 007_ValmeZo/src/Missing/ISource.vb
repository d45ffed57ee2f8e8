''' <summary>
''' ValmeZo's (not Sydadex.Sql.ISource, the source of an ETL load): a named source of a bulk load (BulkAction.Sources, found by the name a table model gives): a data source or a
''' catalog definition.
''' </summary>
Public Interface ISource
    ReadOnly Property Name As String
End Interface
