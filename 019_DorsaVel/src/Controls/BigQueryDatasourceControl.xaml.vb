' Edits a BigQuery data source made of a project, a region and a credential chosen by name from
' the shared Credentials collection. A new credential can be created and selected in place, and
' CopiaDataSource turns the selected name into the credential object for the copy.
Namespace Controls
Public Class BigQueryDatasourceControl:Inherits DataSourceBaseControl
Public Sub New
	DataSource=New DataSourceBigQuery
	InitializeComponent
End Sub
<ModelProperty> Public Property ProjectId As String
<ModelProperty> Public Property Region As String
''' <summary>
''' The choice of regions is fixed to these two values.
''' </summary>
Public Property AvailableRegions As String()={"EU","US"}
<ModelProperty> Public Property CredentialsName As String
Public ReadOnly Property CredentialsNames As IEnumerable(Of String)
	Get
		Return Credentials.EmptyIfNull.Select(Function(c) c.Name).ToList
	End Get
End Property

Private Sub NewCredential
	Dim nc=Paneles.PanelVendorCredentials.ShowDialog(Nothing)
	If nc IsNot Nothing Then
		Credentials.Add(nc)
		CredentialsName=nc.Name
	End If
End Sub

''' <summary>
''' The command is enabled only while a Credentials collection is bound, because NewCredential adds
''' to it.
''' </summary>
Public ReadOnly Property NewCredentialCommand As New Comando(AddressOf NewCredential,Function()Credentials IsNot Nothing)

Friend Overrides Function CopiaDataSource() As IDataSource
	Dim credential=Credentials.EmptyIfNull.FirstOrDefault(Function(c)c.Name.EsEquivalente(CredentialsName))
	If credential Is Nothing Then Throw New KeyNotFoundException(String.Format(ValmeZo.Language.Literals.CredentialsNotFoundParameterBetweenQuotes,CredentialsName))
	Dim ds=New DataSourceBigQuery With{.ProjectId=ProjectId,.Region=Region,.CredentialsName=CredentialsName}
	If credential IsNot Nothing Then
		ds.SetCredentials(credential)
		' The copy carries the credential object itself, so its name is cleared.
		ds.CredentialsName =Nothing
	End If
	Return ds
End Function

End Class
End Namespace
