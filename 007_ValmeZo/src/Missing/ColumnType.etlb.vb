''' <summary>
''' What a catalog column stands on, as the ETL editor's "uses in catalogs" panel marks it: a reference to a column of
''' another table, or a function.
''' </summary>
Public Enum ColumnType
    Reference
    [Function]
End Enum

''' <summary>
''' The kind of statement a statement control edits: the formula of a column.
''' </summary>
Public Enum StatementModes
    FormulaColumn
End Enum
