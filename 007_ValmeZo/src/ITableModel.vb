''' <summary>
''' Contract for a table definition: source and target names, derived identifier, joins to parent
''' tables and column list.
''' </summary>
Public Interface ITableModel

    Property SourceName As String
    Property TargetTableName As String
    ReadOnly Property Identifier As Sydadex.Sql.IIdentifier
    ReadOnly Property Joins As IEnumerable(Of IJoinModel)
    Property Columns As IEnumerable(Of ICommonTableColumn)

End Interface
