Imports Sydadex.Sql

''' <summary>
''' Members read off the classes that implement it.
''' </summary>
Public Interface ICommonTable
    ReadOnly Property Joins As IEnumerable(Of IJoinModel)
    ReadOnly Property Columns As IEnumerable(Of ICommonTableColumn)
End Interface
