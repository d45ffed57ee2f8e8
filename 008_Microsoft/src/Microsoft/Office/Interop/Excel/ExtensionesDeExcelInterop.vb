' Extension helpers for Excel COM interop that create a workbook, add sheets, fill a worksheet
' from a DataTable through an XML map, and save the result to a temporary file. ImportDataTable
' turns the table into XML data and an XML schema, registers the schema as a new XmlMap, creates a
' ListObject at the target range, and has GenerateMapedColumns bind one list column per table
' column by XPath. It then imports the data into the map. Mapping and import failures are gathered
' as tab-indented lines inside the returned result. SaveWorkbookAndClose ends the session, so the
' workbook and application must not be used after it.
Imports Sydadex.Sql
Imports QuanoRex.Model
Imports ValmeZo

Namespace Microsoft.Office.Interop.Excel
    Public Module ExtensionesDeExcelInterop
        Public Const GeneralFormat As String = "General"

        <Runtime.CompilerServices.Extension()>
        Public Sub MarshalReleaseComObject(o As Object)
            Runtime.InteropServices.Marshal.ReleaseComObject(o)
        End Sub
        <Runtime.CompilerServices.Extension()>
        Public Function CreateNewWorkBook(excelApp As Application) As Workbook
            Return excelApp.Workbooks.Add()
        End Function

        <Runtime.CompilerServices.Extension()>
        Public Function SaveWorkbookAndClose(excelApp As Application, wb As Workbook) As IO.FileInfo
            Dim tempFile As IO.FileInfo = TempDirectory.GetTempFile(FileExtensions.XML)


            ' Activating the first sheet before SaveAs makes it the active sheet in the saved
            ' file.
            CType(wb.Sheets(1), Worksheet).Activate()
            wb.SaveAs(tempFile.FullName)
            wb.Close()

            ' The workbook is closed before Excel quits, and both COM references are released only
            ' after that, so nothing touches them once released.
            excelApp.Quit()
            MarshalReleaseComObject(wb)
            MarshalReleaseComObject(excelApp)


            Return tempFile
        End Function

        <Runtime.CompilerServices.Extension()>
        Public Sub AddSheets(wb As Workbook, count As Integer)
            If count > 0 Then
                ' Sheets.Add takes (Before, After, Count), so new sheets go after the current last
                ' one. With 3 sheets and count 2, sheets 4 and 5 are added; zero or a negative
                ' count adds nothing.
                wb.Sheets.Add(, wb.Sheets(wb.Sheets.Count), count)
            End If
        End Sub

        <Runtime.CompilerServices.Extension()>
        Public Function ImportDataTable(sheet As Excel.Worksheet, wb As Workbook, dt As DataTable) As ExecutionResult
            Return sheet.ImportDataTable(wb, dt, sheet.Range("A1"))
        End Function

        <Runtime.CompilerServices.Extension()>
        Public Function ImportDataTable(sheet As Excel.Worksheet, wb As Workbook, dt As DataTable, range As Range) As ExecutionResult
            ' The table is prepared before either XML string is built, so the data and the schema
            ' both reflect that preparation, and the caller's table is changed by this call.
            dt.MakeExcelSerializable()
            Dim dataBefore As String = dt.ToXmlString(SchemaMode.ExcludingSchema)
            Dim schema As String = dt.ToXmlString(SchemaMode.OnlySchema)
            ' Each call registers another map in the workbook, even for the same schema.
            Dim xmlMap As XmlMap = wb.XmlMaps.Add(schema)
            ' The same range is both the source and the destination, and Excel guesses whether its
            ' first row holds headers.
            Dim listObject As ListObject = sheet.ListObjects.AddEx(XlListObjectSourceType.xlSrcRange, range, , XlYesNoGuess.xlGuess, range)
            Dim errors_csv As New Text.StringBuilder

            Dim generateColumnsResult As ExecutionResult = GenerateMapedColumns(listObject, xmlMap, dt)

            If generateColumnsResult.ResultType = ExecutionResultType.Warning Then
                errors_csv.AppendLine(generateColumnsResult.Message)
            End If


            ' An import failure is caught and only recorded as text, so the method still returns a
            ' result instead of throwing.
            Try
                xmlMap.ImportXml(dataBefore, False)
            Catch ex As Exception
                errors_csv.AppendLine("	" & Language.Literals.FailedToImportData)
            End Try

            If generateColumnsResult.ResultType = ExecutionResultType.Success Then
                Return New ExecutionResult(String.Format(Language.Literals.SheetParameterBetweenQuotesCreatedCorrectly, sheet.Name), ExecutionResultType.Success)
            End If

            Return New ExecutionResult(String.Format(Language.Literals.SheetParameterBetweenQuotesCreatedWithTheFollowingErrorsColonParameter, sheet.Name, errors_csv), ExecutionResultType.Error)
        End Function

        <Runtime.CompilerServices.Extension()> _
        Public Function GenerateMapedColumns(ByVal listObject As ListObject, ByVal xmlMap As XmlMap, ByVal dt As DataTable) As ExecutionResult
            ' An unnamed table falls back to "result", which becomes the second step of every
            ' column XPath, for example /Root/result/Price.
            Dim tableName As String = If(dt.TableName.IsNullOrEmpty, "result", dt.TableName)
            Dim listObjectIndex As Integer = 1
            Dim errors_csv As New Text.StringBuilder

            For Each col As DataColumn In dt.Columns
                Dim listColumn As ListColumn

                ' List columns are 1-based and match table columns by position. If the list has 1
                ' column and the table has 3, columns 2 and 3 are added here.
                If (listObject.ListColumns.Count < listObjectIndex) Then
                    listColumn = listObject.ListColumns.Add(listObjectIndex)
                Else
                    listColumn = listObject.ListColumns(listObjectIndex)
                End If
                Try
                    listColumn.Name = col.ColumnName
                    listColumn.Range.EntireColumn.NumberFormat = GeneralFormat
                    ' Any earlier binding is removed first so the column ends up with only the new
                    ' XPath.
                    listColumn.XPath.Clear()
                    ' The last argument marks the XPath as repeating, so the column receives one
                    ' value per imported row, not a single cell.
                    listColumn.XPath.SetValue(xmlMap, $"/Root/{tableName}/{col.ColumnName.ReplaceSpecialCharsOnXmlMap}",, True)
                Catch ex As Exception
                    ' A failed column is left unbound, and the loop goes on with the next column.
                    listColumn.XPath.Clear()
                    errors_csv.AppendLine("	" & String.Format(Language.Literals.FailtureHileLinkingColumnParameter, col.ColumnName))
                End Try

                listObjectIndex += 1
            Next

            ' The message is empty on success. Each failed column adds one line and makes the
            ' result an Error.
            Return New ExecutionResult(errors_csv.ToString, If(errors_csv.Length = 0, ExecutionResultType.Success, ExecutionResultType.Error))
        End Function

    End Module
End Namespace
