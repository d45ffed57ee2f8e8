Imports Sydadex.Sql

''' <summary>
''' Members read off the classes that implement it.
''' </summary>
Public Interface INorterenDirectoryLocation
    Inherits INorterenLocation
    ReadOnly Property Localizator As String
End Interface
