''' <summary>
''' A directory location that can be created, combine paths into child file or directory locations,
''' and enumerate files by pattern, subdirectories and all paths.
''' </summary>
Public Interface IDirectoryLocation
    Inherits ILocation

    ReadOnly Property DirectoryName As String
    Sub Create()
    Function CombineFile(filePath As String) As FileLocation
    Function CombineDirectory(directoryPath As String) As IDirectoryLocation
    Function GetFiles(pattern As String, mode As IO.SearchOption) As IEnumerable(Of FileLocation)
    Function GetDirectories() As IEnumerable(Of IDirectoryLocation)
    Function GetAllPaths() As IEnumerable(Of String)

End Interface
