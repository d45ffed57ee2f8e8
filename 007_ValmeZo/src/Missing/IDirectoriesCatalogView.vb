Imports Sydadex.Sql

''' <summary>
''' Members read off the classes that implement it.
''' </summary>
Public Interface IDirectoriesCatalogView
    Property Items As IEnumerable(Of String)
    Property ExcludedGuids As IEnumerable(Of String)
End Interface
