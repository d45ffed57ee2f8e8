''' <summary>
''' Column statistics fields, numbered 0 (Position) to 9 (Nullable) in declaration order.
''' </summary>
Public Enum StatisticsColumns
    Position
    ColumnName
    DataType
    RowsCount
    NullValues
    NotNullValues
    PctNotNullValues
    DistinctValues
    IsUnique
    Nullable
End Enum
