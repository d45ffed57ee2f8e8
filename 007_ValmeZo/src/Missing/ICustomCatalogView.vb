Imports Sydadex.Sql

''' <summary>
''' Members read off the classes that implement it.
''' </summary>
Public Interface ICustomCatalogView
    Property Items As IEnumerable(Of BusinessItemView)
End Interface
