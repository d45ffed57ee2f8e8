''' <summary>
''' A catalog view that also keeps the GUIDs of the items it excludes.
''' </summary>
Public Interface ICatalogViewWithExcludedItems
    Inherits ICatalogView

    Property ExcludedGuids As IEnumerable(Of String)
End Interface
