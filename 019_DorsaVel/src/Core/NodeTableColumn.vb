''' <summary>
''' The tree node of a column of a table: its name, its type and a key icon for the primary key columns.
''' </summary>
Public Class NodeTableColumn
    Inherits Nodo

    Public Sub New(column As ICommonTableColumn)
        Me.Column = column
        Texto = If(String.IsNullOrEmpty(column.DataType), column.Name, $"{column.Name} ({column.DataType})")
        Icono = Recursos.BitmapImage(If(column.IsPk, "/Resources/img/16x16/icon_databasecolumnpk.png", "/Resources/img/16x16/db_field.png"))
        MostrarComoPadre = False
    End Sub

    Public ReadOnly Property Column As ICommonTableColumn

End Class
