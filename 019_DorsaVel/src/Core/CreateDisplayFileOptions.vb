''' <summary>
''' Where display files are made and read: the folder they go in (and their links are relative to), the catalogs
''' their queries may read and the engine that runs them.
''' </summary>
Public Class CreateDisplayFileOptions
    Public Property RootDirectory As IDirectoryLocation
    Public Property AvailableCatalogs As IEnumerable(Of ICatalogDefinition)
    Public Property Engine As EngineContext
End Class
