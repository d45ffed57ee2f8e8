Imports Parquet.Schema
Imports ValmeZo

Public Module ExtensionesDeSchemaColumn

    ''' <summary>The Parquet field of a column; Nothing (logged) when its type has no .NET type.</summary>
    <Runtime.CompilerServices.Extension>
    Public Function ToParquetField(column As SchemaColumn, logger As Logger) As Field
        Dim netType = column.TryNetDataType
        If netType Is Nothing Then
            logger?.WriteLine($"{column.Name}: {column.ColumnDataType} is not exported to Parquet")
            Return Nothing
        End If
        Return New DataField(column.Name, If(Nullable.GetUnderlyingType(netType), netType), column.AllowDbNull)
    End Function

End Module
