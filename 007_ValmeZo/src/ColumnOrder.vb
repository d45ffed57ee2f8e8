''' <summary>
''' Plain data holder pairing a column name with its order mode.
''' </summary>
Public Class ColumnOrder
    Implements IColumnOrder

    Public Property ColumnName As String Implements IColumnOrder.ColumnName
    Public Property OrderMode As OrderMode Implements IColumnOrder.OrderMode

End Class
