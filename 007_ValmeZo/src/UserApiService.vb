''' <summary>
''' Wraps a MetadataApiService with a fixed user and passes that user on each call, so callers give
''' only paths and objects. The catalog-only constructor builds a new service and leaves the user as
''' Nothing.
''' </summary>
Public Class UserApiService

	Public Property User As AuthenticatedUser

	Protected Property [Api] As MetadataApiService

	Public Sub New(ByVal cat As ICommonCatalog)
		' Each instance built this way gets its own service, which reruns the entity linking.
		MyClass.New(New MetadataApiService(cat), Nothing)
	End Sub

	Public Sub New(ByVal api As MetadataApiService, ByVal user As AuthenticatedUser)
		Me.Api = api
		Me.User = user
	End Sub

	Public ReadOnly Property Catalog As ICommonCatalog
		Get
			Return Api.Catalog
		End Get
	End Property

	Public Function GetObject(Of T)(ByVal path As String, Optional filter As Object = Nothing) As T
		' The result comes from GetDictionary, so the path must resolve to a single dictionary.
		Return Api.GetObject(Of T)(path, Me.User)
	End Function

	Public Function GetObjectArray(Of T)(ByVal path As String, Optional ByVal filter As Object = Nothing) As IEnumerable(Of T)
		Return Api.GetObjectArray(Of T)(path, Me.User, filter)
	End Function

	Protected Function Post(Of T)(ByVal path As String, ByVal obj As T) As String
		Return Api.Post(path, obj, Me.User)
	End Function

	Protected Function Put(Of T)(ByVal path As String, ByVal obj As T) As String
		Return Api.Put(path, obj, Me.User)
	End Function

	Public Function [Delete](ByVal path As String) As String
		Return Api.Delete(path, Me.User)
	End Function

	Public ReadOnly Property DataSource As DatasourceSqlServer
		Get
			Return Api.Catalog.DataSource
		End Get
	End Property
End Class
