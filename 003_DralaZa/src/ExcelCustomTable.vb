' Reads a named table from an Excel file into a DataTable, serving it as a SQL table function
' under the name given in the attribute.
Imports ValmeZo
Imports Sydadex.Sql

<Sydadex.Sql.Name("Sydadex$Excel")>
Public Class ExcelCustomTable
    Implements Sydadex.Sql.ITableFunction

    Public Property FileName As String
    Public Property TableName As String

    Function Table(config As Sydadex.Sql.ISharedContext) As DataTable Implements Sydadex.Sql.ITableFunction.Table
        ' Both names must be set before Table runs, or it throws before the file is opened.
        If FileName.NullIfEmpty().IsNull() Then Throw New NullReferenceException("FileName")
        If TableName.NullIfEmpty().IsNull() Then Throw New NullReferenceException("TableName")
        Return FileName.ToFileInfo(Nothing).VerifyExistence().ReadExcelTable(TableName, Nothing)
    End Function

End Class
