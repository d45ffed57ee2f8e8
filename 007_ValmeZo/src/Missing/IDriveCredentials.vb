Imports Sydadex.Sql

''' <summary>
''' Members read off the classes that implement it.
''' </summary>
Public Interface IDriveCredentials
    Property User As String
    Property Password As String
End Interface
