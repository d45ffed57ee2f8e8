''' <summary>
''' Raised when a column cannot be related to a table. It keeps both objects and names their aliases
''' in the message. Table may be Nothing, which leaves that alias empty.
''' </summary>
Public Class IncompatibleObjectException
    Inherits SydadexException

    Public ReadOnly Property Column As ISydadexColumn
    Public ReadOnly Property Table As ITable
    Public Sub New(column As ISydadexColumn, table As ITable)
        MyBase.New($"Objetos incompatibles. La columna [{column.Alias}] no se puede relacionar con [{table?.TableAlias}]. ")
        Me.Column = column
        Me.Table = table
    End Sub

End Class
