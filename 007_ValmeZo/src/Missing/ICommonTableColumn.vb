Imports Sydadex.Sql

''' <summary>
''' Members read off the classes that implement it.
''' </summary>
Public Interface ICommonTableColumn
    Inherits ITableColumn

    Shadows Property Name As String
    Property IsPk As Boolean
    Property IsNullable As Boolean
    Property DataType As String
    Property IsIdentity As Boolean
End Interface
