''' <summary>
''' Recent-file entry with a location, a date and a pin flag. The collection interface below splits
''' entries into pinned and unpinned untyped enumerables.
''' </summary>
Public Interface IRecentFile
    Property Location As ILocation
    Property [Date] As Date
    Property Pinned As Boolean
End Interface

Public Interface IRecentFileCollection
    ReadOnly Property Pinned As Collections.IEnumerable
    ReadOnly Property Unpinned As Collections.IEnumerable
End Interface
