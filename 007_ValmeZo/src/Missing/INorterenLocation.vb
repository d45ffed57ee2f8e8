Imports Sydadex.Sql

''' <summary>
''' Members read off the classes that implement it.
''' </summary>
Public Interface INorterenLocation
    Property Owner As String
    Property Project As String
    Property Path As String
    Property Uri As Uri
    Property AuthorizationHeader As String
End Interface
