' Edits a Databricks data source made of a host, an HTTP path, a catalog, a token and a staging
' volume. Catalog selection and staging volume creation both work on a copy from CopiaDataSource,
' and CheckProperties validates the host and the staging volume.
Namespace Controls
Public Class DatabricksDatasourceControl:Inherits DataSourceBaseControl
Public Sub New
	DataSource=New DatasourceDatabricks
	InitializeComponent
End Sub
<ModelProperty> Public Property Host As String
<ModelProperty> Public Property HttpPath As String
<ModelProperty> Public Property Catalog As String
<ModelProperty> Public Property Token As String
<ModelProperty> Public Property StagingVolume As String

Private Sub SelectCatalog
	Try
		Dim ds=CType(CopiaDataSource,DatasourceDatabricks)
		' The catalog is cleared on the copy so the picker connects without one; the current value
		' is passed to the picker separately.
		ds.Catalog=Nothing
		Catalog=PanelSelectDatabase.Show(ds,Catalog)
	Catch ex As Exception
		Box(ex)
	End Try
End Sub
Public ReadOnly Property SelectCatalogCommand As New Comando(AddressOf SelectCatalog,Function()Not IsReadOnly AndAlso Host.IsNotNullOrEmpty)

Private Sub CreateStagingVolume
	Try
		Dim ds=CopiaDataSource
		Dim sql=DatasourceDatabricks.CreateStagingVolumeSql(StagingVolume)
		' The statement runs in the execution panel against a new EngineContext whose connection
		' is the copy, not against the Engine bound to this control.
		PanelEjecucion.ShowDialog(New ExecuteNonQueryAction(sql.FreeSqlToRenreVo,sql),New EngineContext With{.Connection=ds},False)
	Catch ex As Exception
		Box(ex)
	End Try
End Sub
''' <summary>
''' The command needs a host and a volume name, because the SQL is built from the volume.
''' </summary>
Public ReadOnly Property CreateStagingVolumeCommand As New Comando(AddressOf CreateStagingVolume,Function()Not IsReadOnly AndAlso Host.IsNotNullOrEmpty AndAlso StagingVolume.IsNotNullOrEmpty)


Friend Overrides Function CopiaDataSource() As IDataSource
	Return New DatasourceDatabricks With{.Host=Host,.HttpPath=HttpPath,.Catalog=Catalog,.Token=Token,.StagingVolume=StagingVolume}
End Function

Public Overrides Function CheckProperties() As Boolean
	If Not DatasourceDatabricks.IsValidHost(Host) Then
		Box($"{ValmeZo.Language.Literals.TheHostIsInvalid} {ValmeZo.Language.Literals.EnterValidDatabricksHostnameSuchAsExamples}")
		Return False
	End If
	If Not DatasourceDatabricks.IsValidStagingVolume(StagingVolume) Then
		Box(ValmeZo.Language.Literals.TheStagingVolumeIsInvalid)
		Return False
	End If
	Return True
End Function


End Class
End Namespace
