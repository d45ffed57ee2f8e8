''' <summary>
''' Describes a file on a server by name, identifier, path segments and location.
''' </summary>
Public Interface IServerFile
    Property Name As String
    Property Guid As String
    Property FileName As String
    Property Path As IEnumerable(Of String)
    Property InvariantAddress As IFileLocation
End Interface
