''' <summary>
''' Placement of pivot table totals: column totals Left (0) or Right (1), and row totals Top, Bottom
''' or InRow (0 to 2).
''' </summary>
<Serializable> Public Enum PivotTableColumnTotalsLocation
    Left = 0
    Right = 1
End Enum

<Serializable> Public Enum PivotTableRowTotalsLocation
    Top = 0
    Bottom = 1
    InRow = 2
End Enum
