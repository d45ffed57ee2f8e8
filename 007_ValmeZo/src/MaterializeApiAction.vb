' Writes an ApiService's OpenAPI document and materialized JSON responses into a target directory.
' A root action, one with no parent, deserializes the service from ServiceLocation, turns off
' caching and writes openapi.json. Child actions built from a parent and a data row reuse the
' parent's service and locations. When Data is set, the work passes to ExecuteDataActions.
' Otherwise a request built from Path and Method goes through the service, and its body is saved
' as JSON.
Imports System.Net.Http
Imports Sydadex.Sql

<Sydadex.Sql.SDL("MATERIALIZE API")>
<Sydadex.Sql.Category("Programación")>
<Obsolete("BORRAR?")>
Public Class MaterializeApiAction
	Inherits ValmeZo.EngineAction
    Implements IHasDataProperty

    Public Property Data As Sql.IQueryStatement Implements IHasDataProperty.Data
    Public Property ParallelExecution As Boolean = False Implements IHasDataProperty.ParallelExecution
    Public Property MaxDegreeOfParallelism As Integer = 10 Implements IHasDataProperty.MaxDegreeOfParallelism
    Public Property ServiceLocation As String
    Public Property TargetLocation As IDirectoryLocation
    Public Property Path As String
    Public Property Method As HttpMethod

    Private ParentMaterilizeAction As MaterializeApiAction
    Private _Service As ApiService

#Region "Constructores"

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Path and Method come from the row when those columns exist, falling back to the parent's
    ''' values. Both locations are copied from the parent.
    ''' </summary>
    Public Sub New(parent As MaterializeApiAction, row As DataRow)
        ParentMaterilizeAction = parent
        Path = row.GetValueIfExistsColumn(Of String)("Path", parent.Path)
        Method = row.GetValueIfExistsColumn(Of HttpMethod)("DatabaseName", parent.Method)
        ServiceLocation = parent.ServiceLocation
        TargetLocation = parent.TargetLocation
    End Sub

#End Region

    Public Property Service As ApiService
        Get
            ' The action's own service comes first, otherwise the parent's, so a chain of children
            ' resolves to the service the root loaded.
            Return If(_Service, ParentMaterilizeAction?.Service)
        End Get
        Set(value As ApiService)
            _Service = value
        End Set
    End Property

    Public Overrides Sub Invoke(engine As EngineContext)
        ' Only the root loads the service and writes the OpenAPI file; children rely on the
        ' inherited Service.
        If ParentMaterilizeAction Is Nothing Then
            Dim serviceLocationFile As FileLocation = Me.GetFileLocation(ServiceLocation, engine)
            Service = serviceLocationFile.SydadexDeserialize(Of ApiService)()
            Service.Cacheable = False

            Dim openApiFileName = "openapi.json"
            Dim openApiObj As Text.Json.Nodes.JsonObject = Service.OpenApi(engine)
            Dim openApiFile As FileLocation = TargetLocation.Combine(openApiFileName)
            openApiFile.WriteText(openApiObj.ToString)
            engine.Logger.WriteLine(String.Format(Language.Literals.GeneratingParameterBetweenQuotes, openApiFileName))
        End If

        ' With Data set, the action returns here, before the location checks and direct
        ' materialization.
        If Data IsNot Nothing Then
            Me.ExecuteDataActions(engine)
            Return
        End If

        NotExpectedException.AssertIsNotNull(ServiceLocation, "ServiceLocation")
        NotExpectedException.AssertIsNotNull(TargetLocation, "TargetLocation")

        Materialize(Service, TargetLocation, Path, Method, engine)
    End Sub

    Public Shared Sub Materialize(service As ApiService, targetDirectory As IDirectoryLocation, path As String, method As HttpMethod, engine As EngineContext)
        Dim request As New ApiRequest(path.ToUri) With {
            .Method = method
        }

        Materialize(service, targetDirectory, request, engine)
    End Sub

    Public Shared Sub Materialize(service As ApiService, targetDirectory As IDirectoryLocation, request As ApiRequest, engine As EngineContext)
        Dim pathStr = request.Path
        engine.Logger.WriteLine(String.Format(Language.Literals.GeneratingParameterBetweenQuotes, pathStr))
        ' GetResponse takes the request from the engine, so it is set just before the call and
        ' cleared after the file is written.
        engine.Request = request
        Dim req As HttpResponseMessage = service.GetResponse(engine)

        ' The output file location is derived from the request path under the target directory.
        Dim jsonLocation = targetDirectory.GetJsonCacheLocation(pathStr)
        jsonLocation.WriteJson(req.StringContent)
        engine.Request = Nothing
    End Sub

End Class
