Imports Sydadex.Sql

''' <summary>
''' Members read off the classes that implement it.
''' </summary>
Public Interface ITableFunction
    Function Table(config As ISharedContext) As DataTable
End Interface
