Imports Sydadex.Sql

''' <summary>
''' Members read off the classes that implement it.
''' </summary>
Public Interface INorterenDirectoryLocation
    Property Owner As String
    Property Project As String
    Property Path As String
    ReadOnly Property Localizator As String
End Interface
