' File and URI helpers for reading a named Excel table into a DataTable, resolving a URI to its S3
' bucket, and building an Excel ODBC data source.
Imports ValmeZo
Imports ValmeZo.Language
Imports System.Data
Imports System.IO
Imports ClosedXML.Excel
Imports System.Data.Odbc
Imports Sydadex.Sql
Imports Parquet
Public Module ExtensionesDeFileInfo
	<Runtime.CompilerServices.Extension>
	Public Function ReadExcelTable(excelFile As FileInfo, tableName As String, Optional driver As String = Nothing) As DataTable
		excelFile.VerifyExistence
		Using wb = New XLWorkbook(excelFile.FullName)
			Dim xltable = wb.GetTableByName(tableName)
			' A missing table raises NullReferenceException carrying the table name. The workbook
			' is disposed when the Using block exits.
			If xltable Is Nothing Then Throw New NullReferenceException(String.Format(Literals.ExcelTableNotFoundColonParameter, tableName))
			Return xltable.AsNativeDataTable
		End Using
	End Function

	<Runtime.CompilerServices.Extension>
	Public Function ToAmazonS3Bucket(uri As Uri) As AmazonS3Bucket
		Return uri.ToDirectoryLocation.Cast(Of AmazonS3DirectoryLocation).Bucket
	End Function

	<Runtime.CompilerServices.Extension>
	Public Function ExcelOdbcConnection(excelFile As FileInfo, Optional driver As String = Nothing) As ValmeZo.DatasourceGeneric
		driver = driver.OrDefault("{Microsoft Excel Driver (*.xls, *.xlsx, *.xlsm, *.xlsb)}")
		' Only the connection string is set here. Driver falls back to the Excel ODBC driver when
		' none is given.
		Dim cxString = $"Driver={driver};Dbq={excelFile.FullName};"
		Dim od = New ValmeZo.DatasourceGeneric With {.ConnectionString = cxString}
		Return od
	End Function

End Module
