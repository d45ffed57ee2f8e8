Imports Sydadex.Sql

''' <summary>
''' Member names double as column aliases in the generated statistics SQL, so renaming one changes
''' the output columns.
''' </summary>
Public Enum StatisticsColumns
    ''' <summary>
    ''' Nombres y otras propiedades de las columnas para la posicion facilitada
    ''' </summary>
    Position
    ColumnName
    DataType

    ''' <summary>
    ''' True si no tiene duplicados y no permite nulos
    ''' </summary>
    IsUnique


    Nullable
    NullValues
    NotNullValues
    PctNotNullValues


    ''' <summary>
    ''' Cardinalidad
    ''' </summary>
    DistinctValues


    RowsCount
End Enum
