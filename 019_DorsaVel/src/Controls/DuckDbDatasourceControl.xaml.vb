' Edits the file path of a DuckDB data source and can create a new database file through a save
' dialog. When an engine environment is bound, copies have their file resolved by that
' environment.
Imports DuckDB.NET.Data

Namespace Controls
Public Class DuckDbDatasourceControl:Inherits DataSourceBaseControl
Public Sub New
	DataSource=New DatasourceDuckDb
	InitializeComponent
End Sub
<ModelProperty> Public Property File As String
Private Sub NewDuckDb
	Dim options=New SaveFileDialogOptions
	options.Extensions={FileExtensions.DuckDB}
	Dim fi=SaveFileDialog.SelectFile(options)
	If fi IsNot Nothing Then
		Dim ds=New DatasourceDuckDb With{.File=fi.FullName}
		Using connection=New DuckDBConnection(ds.GetConnectionString)
			' Opening a DuckDB connection creates the file if it is missing, so File is set only
			' after the open succeeds.
			connection.Open()
			File=fi.FullName
		End Using
	End If
End Sub
Public ReadOnly Property NewDuckDbCommand As New Comando(AddressOf NewDuckDb)

Friend Overrides Function CopiaDataSource() As IDataSource
	Dim ds=New DatasourceDuckDb With{.File=File}
	Dim et=Engine?.EtlEnvironment
	If et IsNot Nothing Then Return et.ResolveDuckDbFile(ds)
	Return ds
End Function

End Class
End Namespace
