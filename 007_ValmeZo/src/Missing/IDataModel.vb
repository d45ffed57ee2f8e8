Imports Sydadex.Sql

''' <summary>
''' Members read off the classes that implement it.
''' </summary>
Public Interface IDataModel
    ReadOnly Property Tables As IEnumerable(Of ITableModel)
    ReadOnly Property Name As String
End Interface
