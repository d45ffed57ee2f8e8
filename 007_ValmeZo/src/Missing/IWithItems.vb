Imports Sydadex.Sql

''' <summary>
''' Members read off the classes that implement it.
''' </summary>
Public Interface IWithItems(Of T)
    Property Items As IEnumerable(Of T)
End Interface
