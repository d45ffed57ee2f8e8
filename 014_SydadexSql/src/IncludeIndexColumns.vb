''' <summary>
''' Renders an INCLUDE clause that wraps the column list's code in parentheses.
''' </summary>
Friend Class IncludeIndexColumns
    Inherits ScriptNode

    Private ReadOnly Columnas As ColumnNameList
    Sub New(cols As ColumnNameList)
        Me.Columnas = cols
    End Sub
    Friend Overrides Function [Code](config As Config) As SqlString
        Return $"INCLUDE ({Me.Columnas.Code(config)})"
    End Function
End Class
