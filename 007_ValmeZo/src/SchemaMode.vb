''' <summary>
''' Use only the schema (0), only the data (1), or both (2).
''' </summary>
Public Enum SchemaMode
    OnlySchema
    OnlyData
    Both
End Enum
