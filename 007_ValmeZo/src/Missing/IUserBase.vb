Imports Sydadex.Sql

''' <summary>
''' Members read off the classes that implement it.
''' </summary>
Public Interface IUserBase
    Property Path As String
    Property Name As String
End Interface
