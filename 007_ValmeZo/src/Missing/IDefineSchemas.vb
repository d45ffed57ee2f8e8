Imports Sydadex.Sql

''' <summary>
''' Members read off the classes that implement it.
''' </summary>
Public Interface IDefineSchemas
    Function AllSchemas() As IEnumerable(Of String)
End Interface
