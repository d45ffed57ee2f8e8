''' <summary>
''' Exposes a collection's item type and the data items it holds.
''' </summary>
Public Interface IDataCollection

    Property DataItemType As DataItemType
    ReadOnly Property Tables As IEnumerable(Of IDataItem)
End Interface
