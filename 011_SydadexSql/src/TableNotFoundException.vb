Friend Class TableNotFoundException
    Inherits SydadexException
    Public Sub New(tableName As String)
        ' The message names the table that was missing from the catalog.
        MyBase.New($"No existe la tabla en el catálogo: {tableName}")
    End Sub
End Class
