Imports System.Runtime.CompilerServices

Partial Public Module ExtensionesDeFileLocation

    ''' <summary>The file's text deserialized as a T, or Nothing when it can't be read (FileLocation.TrySydadexDeserialize for any IFileLocation).</summary>
    <Extension> Public Function TrySydadexDeserialize(Of T)(file As IFileLocation) As T
        Return Sydadex.Sql.CoreModule.[Try](Of T)(Function() file.ReadAllText.SydadexDeserialize(Of T)(TryCast(file, FileLocation)), Nothing)
    End Function

End Module
