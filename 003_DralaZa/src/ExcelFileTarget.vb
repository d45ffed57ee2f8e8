' Exports a DataSet as an Excel workbook: the workbook is first written to a temporary .xlsx file,
' and that file's bytes are then sent to Location.
Imports ValmeZo
Imports Sydadex.Sql

<Sql.SDL("EXCEL TARGET")>
<Sql.DescriptionAttribute(GetType(Language.Literals), "ExcelWorkbook")>
Public Class ExcelFileTarget
    Inherits FileTarget

    Public Overrides Function SaveActionDescription() As String
        Return Language.Literals.GenerateAndSaveExcelWorkbook
    End Function

    Public Overrides Sub SaveDataset(ds As DataSet)
        Dim temp As IO.FileInfo = Common.TempDirectory.GetTempFile(FileExtensions.xlsx)
        ds.SaveAsExcelWorkbook(temp)
        ' Location receives the workbook's bytes, not the temporary file itself.
        Location.WriteBytes(temp.ReadAllBytes)
    End Sub
End Class
