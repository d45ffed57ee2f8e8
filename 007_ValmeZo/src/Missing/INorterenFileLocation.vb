Imports Sydadex.Sql

''' <summary>
''' Members read off the classes that implement it.
''' </summary>
Public Interface INorterenFileLocation
    Inherits INorterenLocation
End Interface
