Imports Sydadex.Sql

''' <summary>
''' Members read off the classes that implement it.
''' </summary>
Public Interface ITypeConverter(Of T)
    ReadOnly Property Convert As T
End Interface
