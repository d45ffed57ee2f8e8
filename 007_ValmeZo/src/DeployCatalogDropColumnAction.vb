''' <summary>
''' Emits ALTER TABLE ... DROP COLUMN IF EXISTS for one column; the table is written as its plain
''' TableName while the column passes through EncorchetaSiToca, and ToString shows only the column.
''' </summary>
Public Class DeployCatalogDropColumnAction
    Inherits DeployCatalogStepAction

    Private ReadOnly Table As CommonTable
    Private ReadOnly ColumnName As String

    Public Sub New(ByVal table As CommonTable, ByVal columnName As String)
        Me.Table = table
        Me.ColumnName = columnName
    End Sub

    Public Overrides Function RenreVoCode() As String
        Return String.Format("ALTER TABLE {0} DROP COLUMN IF EXISTS {1}", Me.Table.TableName, Me.ColumnName.EncorchetaSiToca)
    End Function

    Public Overrides Function ToString() As String
        Return String.Format("DROP COLUMN {0}", Me.ColumnName.EncorchetaSiToca)
    End Function

End Class
