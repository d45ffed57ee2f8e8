' Maps slash-separated paths onto a tree of ApiResource nodes rooted at the catalog, and turns
' requests into SQL. Reads go through ApiContext.Get. Writes go through ExecuteVerb, which asks
' EvaluateSql for a statement once GetResource has matched the route and appended the path
' variables to the request. The typed helpers convert results to the caller's type by serializing
' them to JSON and back. ExecutedQueries collects the statements run by this instance, while
' SampleDictionary is shared by all instances.
Imports System.Net.Http
Imports ValmeZo
Imports Sydadex.Sql

Public Class ApiService


    Public Sub New(cat As CommonCatalog)
        Me.Catalog = cat
        ' The root is initialized before anything walks the resource tree below.
        DirectCast(cat.ApiResourceRoot, ApiResource)?.Initialize()
        ' Entities are materialized once so that each directory lookup scans a list instead of
        ' re-walking the tree. A directory whose referenced name matches no entity gets Nothing,
        ' and with duplicate names the first match wins.
        Dim alle As List(Of ApiData) = AllEntities.ToList
        For Each d In AllDirectoryDatas
            If d.ReferencedEntityName IsNot Nothing Then
                d.ReferencedEntity = alle.Where(Function(e) e.EntityName = d.ReferencedEntityName).FirstOrDefault
            End If
        Next
    End Sub

    Public Function Exists(path As String, Optional user As AuthenticatedUser = Nothing) As Boolean
        Return [Get](path) IsNot Nothing
    End Function

    Public Function GetDictionary(path As String, user As AuthenticatedUser) As ObjectDictionary
        Return [Get](path, user)
    End Function

    Public Function GetObjectArray(Of T)(path As String, user As AuthenticatedUser, Optional filter As Object = Nothing) As IEnumerable(Of T)
        ' The result of Get must be a sequence of dictionaries, or the DirectCast throws. The JSON
        ' round trip then maps each dictionary onto T by property name.
        Return DirectCast([Get](path, user, filter), IEnumerable(Of ObjectDictionary)).JsonSerialize.JsonDeserialize(Of IEnumerable(Of T))
    End Function

    Public Function GetObject(Of T)(path As String, user As AuthenticatedUser) As T
        Return GetDictionary(path, user).JsonSerialize.JsonDeserialize(Of T)
    End Function

    Public Function GetJson(req As ApiRequest) As String

        Return ExtensionesDeObject_Common.JsonSerialize([Get](req))
    End Function

    Public Function GetJson(path As String, Optional user As AuthenticatedUser = Nothing) As String
        Dim req As New ApiRequest(path, user)
        Return GetJson(req)
    End Function

    Public Function [Get](path As String, Optional user As AuthenticatedUser = Nothing, Optional filter As Object = Nothing) As Object
        Dim req As New ApiRequest(path) With {.User = user, .Filter = filter}
        Return [Get](req)
    End Function

    Public Sub DeleteIfExists(path As String, Optional user As AuthenticatedUser = Nothing)
        If Exists(path, user) Then Delete(path, user)
    End Sub

    Public Function Delete(path As String, user As AuthenticatedUser) As String
        Dim req As New ApiRequest(path) With {.Method = HttpMethod.Delete, .User = user}
        Return ExecuteVerb(req)
    End Function

    Public Function Post(Of T)(path As String, obj As T, user As AuthenticatedUser) As String
        Dim req As New ApiRequest(path) With {.Method = HttpMethod.Post, .Body = obj.JsonSerialize, .User = user}
        Return ExecuteVerb(req)
    End Function

    Public Function Put(Of T)(path As String, obj As T, user As AuthenticatedUser) As String
        Dim req As New ApiRequest(path) With {.Method = HttpMethod.Put, .Body = obj.JsonSerialize, .User = user}
        Return ExecuteVerb(req)
    End Function

    ''' <summary>
    ''' Returns a fixed message built from the verb, for example "POST executed.", rather than any
    ''' row count.
    ''' </summary>
    Public Function ExecuteVerb(req As ApiRequest) As String
        Dim path = req.Path
        Dim verb = req.Method
        Dim sql = EvaluateSql(req)
        ' The statement is recorded before it runs, so a failing statement still appears in the
        ' log.
        Me.ExecutedQueries.Add(sql)
        Try
            Catalog.DataSource.ExecuteNonQuery(sql)
        Catch ex As Exception
            ' Every failure is rewrapped with the method and path, and the original is kept as the
            ' inner exception.
            Throw New ExecutingVerbException(req.MethodAndPath, ex)
        End Try
        Return $"{verb.ToString.ToUpper} executed."
    End Function

    Public Function ExecuteSelect(renreVo As String, req As ApiRequest) As DataTable
        Me.ExecutedQueries.Add(renreVo)
        Dim roe = Catalog.EngineContext
        ' A request with no variables gets an empty list, so variables from an earlier request do
        ' not leak into the shared engine context.
        roe.ParseOptions.Variables = req.Variables.EmptyIfNull.ToList
        Dim zq As New RenreVoExecutionRequest(renreVo, roe)
        ' The query is also recorded on the request itself, so callers can inspect what a single
        ' request ran.
        req.ExecutedQueries.Add(zq)
        Return Catalog.DataSourceEfectivo.ExecuteQuery(zq)
    End Function
    Public Function [Get](req As ApiRequest) As Object
        Return ApiContext.Get(Me, req)
    End Function

    Public Function EvaluateSql(path As String, method As HttpMethod, body As String) As String
        Dim req As New ApiRequest(path) With {.Method = method, .Body = body}
        Return EvaluateSql(req)
    End Function

    ''' <summary>
    ''' GetResource runs first because it fills req.Variables, and the WHERE predicate is built from
    ''' those variables. Delete and Put are limited by that predicate. Post inserts the decoded body
    ''' without one. Any other verb, Get included, throws.
    ''' </summary>
    Public Function EvaluateSql(req As ApiRequest) As String
        Dim verb = req.Method
        Dim ac = GetResource(req)
        Dim directory = CType(ac.Data, ApiData)
        Dim table As ITable = Catalog.FindTableByAlias(ac.Table)
        Dim w = directory?.PredicateSql(req.Variables)
        If table Is Nothing Then
            Throw New NotImplementedException
        ElseIf verb = HttpMethod.Delete Then
            Return table.DeleteRowByItsPrimaryKeySentence(w)
        ElseIf verb = HttpMethod.Put Then
            Dim bodydic As ObjectDictionary = req.BodyDictionary
            ' The body's keys are converted into a dictionary keyed to the table's columns by the
            ' directory data.
            Dim dic = directory.DecodeDictionary(bodydic, table)
            Return table.UpdateRowByItsPrimaryKeySentence(dic, w)
        ElseIf verb = HttpMethod.Post Then
            Dim bodydic As ObjectDictionary = req.BodyDictionary
            Dim dic = directory.DecodeDictionary(bodydic, table)
            Return table.InsertSentence(dic)
        Else
            Throw New NotImplementedException
        End If
    End Function

    ''' <summary>
    ''' The method-specific match is tried first. A plain path match then separates the two
    ''' failures: no route at all gives route-not-found, while a route without this method gives
    ''' method-not-allowed.
    ''' </summary>
    Friend Function GetResource(req As ApiRequest) As ApiResource
        Dim path As String = req.Path
        Dim ac As ApiResource = GetResource(path, req.Method)
        If ac Is Nothing Then
            ac = GetResource(path)
            If ac Is Nothing Then
                Throw New RouteNotFoundApiException()
            End If
            Throw New MethodNotAllowedApiException()
        End If
        ' Variables are appended to the request, so resolving the same request twice adds them
        ' twice.
        req.Variables.AddRange(ac.GetVariables(path, req.Method))
        Return ac
    End Function



    Public Function GetResource(path As String) As ApiResource
        Dim pp = path.PathParts.SkipEmpties().ToList
        ' Empty path segments are skipped, so "a//b/" matches like "a/b". Matching is done as a
        ' Get, whatever methods the resource allows.
        Return AllResources.Where(Function(rec) rec.Match(pp, HttpMethod.Get)).FirstOrDefault
    End Function

    Public Function GetResource(path As String, method As HttpMethod) As ApiResource
        Dim pp = path.PathParts.Where(Function(s) Not s.IsNullOrEmpty).ToList
        ' Resources are filtered by their allowed methods before matching. The first hit in tree
        ' order wins, with the root ahead of its descendants.
        Return AllResources.Where(Function(rec) rec.AllowedMethods.Contains(method)).Where(Function(rec) rec.Match(pp, method)).FirstOrDefault
    End Function

    Public Function GetEntityByName(name As String) As ApiData
        Return AllEntities.Where(Function(e) e.EntityName = name).FirstOrDefault
    End Function

    ''' <summary>
    ''' Walks from the matched resource up through its parents and drops one trailing URL part per
    ''' step. Each resource that has variables maps its first variable to the part at that level.
    ''' For parts a/b/c, the matched resource takes "c", its parent "b", and the grandparent "a".
    ''' </summary>
    Public Sub UpdateSampleDictionary(path As String)
        Dim url = path.GetUrlParts
        Dim actual = GetResource(path)
        While actual IsNot Nothing
            If actual.Variables.Count Then Sydadex.Sql.ExtensionesDeDictionary.AddOrUpdate(Of String, String)(SampleDictionary, actual.Variables.First, url.Last)
            url = url.AllButLast.ToList
            actual = actual.Parent
        End While
    End Sub

    Public Function AllEntities() As IEnumerable(Of ApiData)
        Return AllDirectoryDatas.Where(Function(d) d.IsEntity)
    End Function

    Public Function GenerateClientCode(lang As GeneratorLanguages) As String
        Return LanguageGenerator.Create(lang).ClientCode(Me)
    End Function

    Public Iterator Function AllResources() As IEnumerable(Of ApiResource)
        ' Yields nothing when the catalog has no root.
        Dim root = DirectCast(Catalog.ApiResourceRoot, ApiResource)
        If root IsNot Nothing Then
            Yield root
            For Each r As ApiResource In root.AllItems
                Yield r
            Next
        End If
    End Function

    Public Iterator Function AllDirectoryDatas() As IEnumerable(Of ApiData)
        For Each ac In AllResources
            For Each e In ac.AllDatas
                If e.IsDirectory Then Yield e
            Next
        Next
    End Function

    Public Property Catalog As CommonCatalog

    ''' <summary>
    ''' Both ExecuteVerb and ExecuteSelect append here.
    ''' </summary>
    Public Property ExecutedQueries As New List(Of String)

    ''' <summary>
    ''' Shared: every ApiService instance reads and writes the same sample values.
    ''' </summary>
    Friend Shared ReadOnly SampleDictionary As New StringDictionary(Of String)

End Class
