Imports Sydadex.Sql

''' <summary>
''' A catalog table (Sql's ITable) with the members the catalog, deploy and view code read off it.
''' </summary>
Public Interface ICommonTable
    Inherits ITable
    ReadOnly Property Joins As IEnumerable(Of IJoinModel)
    ReadOnly Property Columns As IEnumerable(Of ICommonTableColumn)
    Property ForeignKeys As IEnumerable(Of IForeignKey)
    Property Indexes As IEnumerable(Of TableIndex)
    Property IsView As Boolean
    ReadOnly Property IsSubquery As Boolean
    Property ShowAsView As Boolean
    Property ViewName As String
End Interface
