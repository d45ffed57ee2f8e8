''' <summary>
''' A table function (a class marked with Name that gives a table): ValmeZo's and DralaZa's, which names it
''' Sydadex.Sql.ITableFunction. Members read off the classes that implement it.
''' </summary>
Public Interface ITableFunction
    Function Table(config As ISharedContext) As DataTable
End Interface
