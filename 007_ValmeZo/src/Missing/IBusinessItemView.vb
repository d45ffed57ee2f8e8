Imports Sydadex.Sql

''' <summary>
''' Members read off the classes that implement it.
''' </summary>
Public Interface IBusinessItemView
    Property Catalog As ICommonCatalog
    Property ItemGuid As String
    Property Items As IEnumerable(Of BusinessItemView)
    ReadOnly Property BusinessItem As ICommonBusinessItem
End Interface
