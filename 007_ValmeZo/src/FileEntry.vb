' Pairs a FileStore with one file's location. The name-based constructor resolves that location
' under the store's directory for the given engine and then delegates to the other constructor.
Imports Sydadex.Sql

Public Class FileEntry

    Public Sub New(engine As EngineContext, fileStore As FileStore, fileName As String)
        Me.New(fileStore, fileStore.DirectoryLocation(engine).Combine(fileName))
    End Sub

    Public Sub New(fileStore As FileStore, fileLocation As FileLocation)
        _FileStore = fileStore
        _FileLocation = fileLocation
    End Sub

    Public ReadOnly Property FileStore As FileStore
    Public ReadOnly Property FileLocation As FileLocation

End Class
