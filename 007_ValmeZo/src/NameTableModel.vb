' Table model whose source is an existing table named by TableName, read as a whole rather than
' through a query.
Imports System.Collections.Generic
Imports Sydadex.Sql

<SDL("NAME TABLE MODEL")>
Public Class NameTableModel : Inherits TableModel

    Public Property TableName As String

    Public Overrides Function GetRenreVo() As String
        ' SelectAllSql builds the select-all statement from the identifier parsed out of
        ' TableName.
        Return ExtensionesDeIForeignKey.SelectAllSql(TableName.ToIdentifier)
    End Function

    ''' <summary>
    ''' Reads the column metadata from the data source's catalogue instead of running the SQL, so no
    ''' query is executed.
    ''' </summary>
    Public Overrides Function SourceColumns(action As BulkAction) As IEnumerable(Of ColumnInfo)
        Dim table = action.GetDataSource(Me).GetTableInfo(TableName.ToIdentifier)

        ' A missing table is reported as a SydadexException carrying the table name.
        If table Is Nothing Then
            Throw New SydadexException($"{Language.Literals.TableNotFound}: {TableName}")
        End If

        Return table.Columns.ToList

    End Function

End Class
