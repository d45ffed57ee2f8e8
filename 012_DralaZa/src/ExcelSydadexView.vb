' Reads a named table from an Excel file into a DataTable. Both names are required, and the file
' name's context placeholders are resolved before its existence is checked.
Imports System.IO
Imports ValmeZo
Imports Sydadex.Sql

<Name("Sydadex$Excel")>
Public Class ExcelSydadexView
    Inherits DataTableCronoView
    Public Property FileName As String
    Public Property TableName As String
    Public Overrides Function Table(context As ISharedContext) As DataTable
        If FileName.NullIfEmpty.IsNull Then Throw New NullReferenceException("FileName")
        If TableName.NullIfEmpty.IsNull Then Throw New NullReferenceException("TableName")
        Dim file As FileInfo = FileName.Replace(context).ToFileLocation.GetAsFileInfo.VerifyExistence
        Return file.ReadExcelTable(TableName)
    End Function
End Class
