Imports Sydadex.Sql

''' <summary>
''' Members read off the classes that implement it.
''' </summary>
Public Interface IUser
    Property FullName As String
    Property Name As String
End Interface
