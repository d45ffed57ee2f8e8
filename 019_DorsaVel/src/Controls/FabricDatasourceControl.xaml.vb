' Edits a Fabric data source made of a server, a database and client credentials, and lets the
' user pick the database through a copy built by CopiaDataSource.
Namespace Controls
Public Class FabricDatasourceControl:Inherits DataSourceBaseControl
Public Sub New
	Dim ds=New DatasourceFabric
	' The dialect is set before the model is handed to DataSource, so the wrapped model already
	' carries it.
	ds.Dialect=SqlDialect.SqlServer
	DataSource=ds
	InitializeComponent
End Sub
<ModelProperty> Public Property Server As String
<ModelProperty> Public Property Database As String
<ModelProperty> Public Property ClientId As String
<ModelProperty> Public Property ClientSecret As String
<ModelProperty> Public Property Authentication As String


Private Sub SelectDatabase
	Try
		Dim ds=CType(CopiaDataSource,DatasourceFabric)
		' The database is cleared on the copy so the picker connects at server level; the current
		' value is passed separately.
		ds.Database=Nothing
		Database=PanelSelectDatabase.Show(ds,Database)
	Catch ex As Exception
		Box(ex)
	End Try
End Sub
Public ReadOnly Property SelectDatabaseCommand As New Comando(AddressOf SelectDatabase,Function()Not IsReadOnly AndAlso Server.IsNotNullOrEmpty)

Friend Overrides Function CopiaDataSource() As IDataSource
	Return New DatasourceFabric With{
		.Server=Server,
		.Database=Database,
		.ClientId=ClientId,
		.ClientSecret=ClientSecret
	}
End Function

End Class
End Namespace
