''' <summary>
''' A file held by a drive (a server, memory or any other store), read and written as bytes.
''' </summary>
Public Interface IFileLocation
    Inherits ILocation
    ReadOnly Property FileName As String
    ReadOnly Property IsReadOnly As Boolean
    Sub WriteBytes(bytes() As Byte)
    Sub UpdateReadOnlyState()
    Function ReadAllBytes() As Byte()
    Function ReadAllText() As String
    Sub CreateIfNotExists()
    Sub WriteHeaderProperty(Of T)(name As String, value As T)
End Interface
