Imports Sydadex.Sql

''' <summary>
''' Callers must handle GitCredentials being Nothing.
''' </summary>
<SDL("GIT PROJECT", SerializationModes.AllProperties)>
Public Interface IGitProject

    ''' <summary>
    ''' Working directory
    ''' </summary>
    <SerializeAsString()>
    Property Directory() As Io.DirectoryInfo

    ''' <summary>
    ''' Optional credentials
    ''' </summary>
    Property GitCredentials() As GitCredentials

End Interface
