''' <summary>
''' The tree node of a table of a data model: its name and icon (drops of the node insert its name).
''' </summary>
Public Class NodeTableModel
    Inherits Nodo

    Public Sub New(table As ITableModel)
        Me.Table = table
        Texto = table?.Identifier?.FullName
        Icono = Recursos.BitmapImage("/Resources/img/16x16/table_sql.png")
    End Sub

    Public ReadOnly Property Table As ITableModel

End Class
