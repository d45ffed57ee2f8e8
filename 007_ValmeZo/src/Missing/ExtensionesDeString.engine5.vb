Partial Public Module ExtensionesDeString

    ''' <summary>
    ''' The object of type T that the SDL text of the file describes: its relative paths are read from the file's
    ''' folder, and the action (any IWithSourceLocation) keeps the file it came from, as ToStatements does for
    ''' statements (GetFileLocation resolves its paths from there).
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function SydadexDeserialize(Of T)(sdl As String, location As FileLocation, engine As EngineContext) As T
        Dim folder = location?.ParentDirectory?.Localizator
        Dim result = Sydadex.Sql.ExtensionesDeString.SydadexDeserialize(Of T)(sdl, If(folder Is Nothing, Nothing, New Sydadex.Sql.GenericPathString(folder)), engine)
        Dim withSource = TryCast(result, Sydadex.Sql.IWithSourceLocation)
        If withSource IsNot Nothing AndAlso location IsNot Nothing Then withSource.SourceFileLocation = location
        Return result
    End Function

End Module
