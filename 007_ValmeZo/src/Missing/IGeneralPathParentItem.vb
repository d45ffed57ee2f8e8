Imports Sydadex.Sql

''' <summary>
''' Members read off the classes that implement it.
''' </summary>
Public Interface IGeneralPathParentItem(Of T)
    ReadOnly Property Uri As Uri
    ReadOnly Property Name As String
    ReadOnly Property Drive As IDrive
    Function Parent() As T
End Interface
