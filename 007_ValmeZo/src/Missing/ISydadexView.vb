Imports Sydadex.Sql

''' <summary>
''' Members read off the classes that implement it.
''' </summary>
Public Interface ISydadexView
    ReadOnly Property ColumnNames As IEnumerable(Of String)
    Function RenreVo(request As TranspileContext) As String
End Interface
