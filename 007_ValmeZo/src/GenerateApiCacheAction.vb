' Engine action that writes an offline cache for an API service. It loads the service definition
' from a file and gets its cacheable endpoints. It rejects services with caching disabled or with
' no cacheable endpoints, then picks a target directory. It writes an OpenAPI document restricted
' to the cacheable endpoints as openapi.json. It then materializes each endpoint with a GET
' request into that same directory.
Imports Sydadex.Sql
Imports System.Text.Json

<SDL("GENERATE API CACHE")>
<Category("Programación")>
Public Class GenerateApiCacheAction
    Inherits EngineAction

    Public Property ServiceLocation As String
    Public Property CacheLocation As String
    Public Property DeleteAll As Boolean
    ''' <summary>The file store the cache goes to, instead of the service's FileStoreCache.</summary>
    Public Property FileStoreName As String

    ''' <summary>
    ''' Target directory precedence is CacheLocation first, then FileStoreName, then the service's
    ''' FileStoreCache. DeleteAll clears the chosen directory before anything is written.
    ''' </summary>
    Public Overrides Sub Invoke(engine As EngineContext)
        Dim apiService As ApiService = Me.GetFileLocation(ServiceLocation, engine).SydadexDeserialize(Of ApiService)
        Dim cacheableEndpoints As List(Of String) = New List(Of String)(apiService.CacheableEndpoints(engine))

        If Not apiService.Cacheable Then Throw New SydadexException("El servicio no está configurado para mantener cache")
        If cacheableEndpoints.Count = 0 Then Throw New SydadexException("El servicio no tiene ningún endpoint con cache")

        Dim storeName = If(FileStoreName.IsNullOrEmpty, apiService.FileStoreCache, FileStoreName)
        Dim apiCacheLocation As IDirectoryLocation = If(storeName.IsNullOrEmpty, Nothing, engine.GetFileStoreDirectoryByName(storeName))
        If CacheLocation IsNot Nothing Then apiCacheLocation = Me.GetDirectoryLocation(CacheLocation, engine)
        If DeleteAll Then apiCacheLocation.DeleteAllContent

        Dim cacheFileName As String = "openapi.json"
        Dim openApi As Nodes.JsonObject = apiService.OpenApiOnlyCacheable(engine)
        apiCacheLocation.Combine(cacheFileName).WriteText(openApi.ToString)

        engine.Logger.WriteLine($"Generando '{cacheFileName}'")

        ' Caching is switched off only on this deserialized service instance, just before each
        ' cacheable endpoint is materialized. The endpoint list was captured earlier, so it is
        ' unaffected.
        apiService.Cacheable = False
        For Each endpoint As String In cacheableEndpoints
            MaterializeApiAction.Materialize(apiService, apiCacheLocation, endpoint, Net.Http.HttpMethod.Get, engine)
        Next
    End Sub
End Class
