' Serves an API described by the catalog's resource tree. Paths are matched to resources, reads go
' through ApiContext, and writes become insert, update or delete SQL run on the catalog's data
' source. The constructor initializes the root resource and links each directory data to its
' referenced entity by name, before any lookup. Executed SQL and query text are appended to
' ExecutedQueries.
Imports ValmeZo.Language
Imports Sydadex.Sql

<Obsolete("Se tiene que eliminar.")>
Public Class MetadataApiService

	Public Sub New(ByVal cat As ValmeZo.CommonCatalog)
		Catalog = cat

		Dim rootRes = CType(cat.ApiResourceRoot, ApiResource)
		rootRes?.Initialize()

		' Entities are listed once, so the resource tree is not walked again for each data. Data
		' without a referenced name is skipped, and a name with no matching entity leaves
		' ReferencedEntity as Nothing.
		Dim entities = AllEntities.ToList
		For Each aData In AllDirectoryDatas()
			If aData.ReferencedEntityName Is Nothing Then
				Continue For
			End If
			aData.ReferencedEntity = entities.Where(Function(e) e.EntityName = aData.ReferencedEntityName).
			FirstOrDefault
		Next
	End Sub

	Public Property ExecutedQueries As New List(Of String)

	Public Property Catalog As CommonCatalog

	Public Function Exists(ByVal path As String, Optional ByVal user As AuthenticatedUser = Nothing) As Boolean
		Return [Get](path, Nothing) IsNot Nothing
	End Function

	Public Function GetDictionary(ByVal path As String, ByVal user As AuthenticatedUser) As ObjectDictionary
		Return [Get](path, user)
	End Function

	Public Function GetObjectArray(Of T)(ByVal path As String, ByVal user As AuthenticatedUser, Optional ByVal filter As Object = Nothing) As IEnumerable(Of T)
		' Converts the dictionaries returned by Get into T by a JSON round trip. Get must return a
		' sequence of ObjectDictionary, or the cast throws.
		Return CType([Get](path, user, filter), IEnumerable(Of ObjectDictionary)).JsonSerialize.JsonDeserialize(Of IEnumerable(Of T))()
	End Function

	Public Function GetObject(Of T)(ByVal path As String, ByVal user As AuthenticatedUser) As T
		Return GetDictionary(path, user).JsonSerialize.JsonDeserialize(Of T)()
	End Function

	Public Function GetJson(ByVal req As ApiRequest) As String
		Return ExtensionesDeObject_Common.JsonSerialize([Get](req))
	End Function

	Public Function GetJson(ByVal path As String, Optional ByVal user As AuthenticatedUser = Nothing) As String
		Return GetJson(New ApiRequest(path, user))
	End Function

	Public Function [Get](ByVal path As String, Optional ByVal user As AuthenticatedUser = Nothing, Optional ByVal filter As Object = Nothing) As Object
		Dim req As New ApiRequest(path) With {
			.User = user,
			.Filter = filter
		}
		Return [Get](req)
	End Function

	Public Sub DeleteIfExists(ByVal path As String, Optional ByVal user As AuthenticatedUser = Nothing)
		' Delete is only attempted when Get returns something for the path.
		If Exists(path, user) Then Delete(path, user)
	End Sub

	Public Function Delete(ByVal path As String, ByVal user As AuthenticatedUser) As String
		Dim req As New ApiRequest(path) With {
			.Method = Net.Http.HttpMethod.Delete,
			.User = user
		}
		Return ExecuteVerb(req)
	End Function

	Public Function Post(Of T)(ByVal path As String, ByVal obj As T, ByVal user As AuthenticatedUser) As String
		Dim req As New ApiRequest(path) With {
			.Method = Net.Http.HttpMethod.Post,
			.Body = obj.JsonSerialize.ToStream,
			.User = user
		}
		Return ExecuteVerb(req)
	End Function

	Public Function Put(Of T)(ByVal path As String, ByVal obj As T, ByVal user As AuthenticatedUser) As String
		Dim req = New ApiRequest(path) With {
			.Method = Net.Http.HttpMethod.Put,
			.Body = obj.JsonSerialize.ToStream,
			.User = user
		}
		Return ExecuteVerb(req)
	End Function

	Public Function ExecuteVerb(ByVal req As ApiRequest) As String
		Dim path = req.Path
		Dim method = req.Method

		' The SQL is logged before it runs, so a failing statement is still listed. Any failure is
		' rethrown wrapped with the request's method and path.
		Dim sql = EvaluateSql(req)
		ExecutedQueries.Add(sql)

		Try
			Catalog.DataSource.ExecuteNonQuery(sql, Nothing)
		Catch ex As Exception
			Throw New ExecutingVerbException(req.MethodAndPath, ex)
		End Try

		' For example, a Put returns "PUT executed."; no row count is reported.
		Return $"{method.ToString.ToUpper} executed."
	End Function

	Public Function ExecuteSelect(ByVal renreVo As String, ByVal req As ApiRequest) As DataTable
		ExecutedQueries.Add(renreVo)

		Dim ctx = Catalog.EngineContext
		' Non-null request variables become the parse variables of the catalog's engine context.
		' The execution request is then recorded on the request as well.
		ctx.ParseOptions.Variables = req.Variables.EmptyIfNull.SkipNulls.ToList
		Dim exeReq = New RenreVoExecutionRequest(renreVo, ctx)
		req.ExecutedQueries.Add(exeReq)

		Return exeReq.ExecuteQuery(Catalog.DataSourceEfectivo, Nothing)
	End Function

	Public Function [Get](ByVal req As ApiRequest) As Object
		Return ApiContext.Get(Me, req)
	End Function

	Public Function EvaluateSql(ByVal path As String, ByVal method As Net.Http.HttpMethod,
		ByVal body As String) As String

		Dim req = New ApiRequest(path) With {
			.Method = method,
			.Body = body.ToStream
		}
		Dim res = EvaluateSql(req)
		Return res
	End Function

	Public Function EvaluateSql(ByVal req As ApiRequest) As String
		Dim method = req.Method
		Dim rec = GetResource(req)

		Dim data As ApiData = rec.Data
		Dim tbl = Catalog.FindTableByAlias(rec.Table)

		' The primary-key predicate is built from the path variables that GetResource added to the
		' request. It is Nothing when the resource has no data.
		Dim pk = data?.PredicateSql(req.Variables)

		' Only Delete, Put and Post produce SQL. Example: a PUT yields an update limited by pk
		' using the decoded body, and a POST yields an insert that ignores pk.
		If tbl Is Nothing Then
			Throw New NotImplementedException
		ElseIf method = Net.Http.HttpMethod.Delete Then
			Return tbl.DeleteRowByItsPrimaryKeySentence(pk)
		ElseIf method = Net.Http.HttpMethod.Put Then
			Dim objDic = req.BodyDictionary
			Dim dic = data.DecodeDictionary(objDic, tbl)
			Return tbl.UpdateRowByItsPrimaryKeySentence(dic, pk)
		ElseIf method = Net.Http.HttpMethod.Post Then
			Dim objDic = req.BodyDictionary
			Dim dic = data.DecodeDictionary(objDic, tbl)
			Return tbl.InsertSentence(dic)
		Else
			Throw New NotImplementedException
		End If
	End Function

	Friend Function GetResource(ByVal req As ApiRequest) As ApiResource
		Dim path = req.Path
		' When no resource allows the method, a second match that ignores the method decides
		' between route-not-found and method-not-allowed.
		Dim rec = GetResource(path, req.Method)
		If rec Is Nothing Then
			rec = GetResource(path)
			If rec Is Nothing Then
				Throw New RouteNotFoundApiException
			Else
				Throw New MethodNotAllowedApiException
			End If
		End If
		' Variables taken from the path are appended to the request for later predicate building.
		req.Variables.AddRange(rec.GetVariables(path, req.Method))
		Return rec
	End Function

	Public Function GetResource(ByVal path As String) As ApiResource
		' Empty segments are dropped, so doubled or leading slashes do not shift matching. The
		' first match in tree order, root first, wins.
		Dim pp = path.PathParts.SkipEmpties.ToList
		Return AllResources.Where(Function(rec) rec.Match(pp, Net.Http.HttpMethod.Get)).
	 FirstOrDefault
	End Function

	Public Function GetResource(ByVal path As String, ByVal method As Net.Http.HttpMethod) As ApiResource
		Dim pp = path.PathParts.Where(Function(s) Not s.IsNullOrEmpty).ToList
		Return AllResources.Where(Function(rec) rec.AllowedMethods.Contains(method)).
	 Where(Function(rec) rec.Match(pp, method)).FirstOrDefault
	End Function

	Public Function GetEntityByName(ByVal name As String) As ApiData
		Return AllEntities().Where(Function(e) e.EntityName = name).
		FirstOrDefault
	End Function

	Public Sub UpdateSampleDictionary(ByVal path As String)

		' Walks from the matched resource up through its parents. Each level pairs its first
		' variable with the last remaining URL part, then drops that part. Example: parts a, b, c
		' and variable x give x = c, and the parent then sees a, b.
		Dim array = path.GetUrlParts
		Dim rec = GetResource(path)
		While rec IsNot Nothing
			If rec.Variables.Count Then
				SampleDictionary.AddOrUpdate(rec.Variables.First, array.Last)
			End If
			array = array.AllButLast.ToList
			rec = rec.Parent
		End While

	End Sub

	''' <summary>
	''' Shared by every instance, so sample values persist across services.
	''' </summary>
	Friend Shared ReadOnly SampleDictionary As New StringDictionary(Of String)

	''' <summary>
	'''Crea una lista con todas las entidades
	''' </summary>
	Public Function AllEntities() As IEnumerable(Of ApiData)
		Return AllDirectoryDatas.Where(Function(d) d.IsEntity)
	End Function

	Public Function GenerateClientCode(ByVal lang As GeneratorLanguages) As String
		Dim gene = LanguageGenerator.Create(lang)
		Return gene.ClientCode(Me)
	End Function

	''' <summary>
	''' Crea una lista con todos los recursos del API
	''' </summary>
	Public Iterator Function AllResources() As IEnumerable(Of ApiResource)
		Dim root = CType(Me.Catalog.ApiResourceRoot, ApiResource)
		' A missing root yields an empty sequence, so lookups return Nothing.
		If root Is Nothing Then Return

		Yield root

		For Each child In root.AllItems()
			Yield CType(child, ApiResource)
		Next

	End Function

	''' <summary>
	''' Crea una lista con todos los datos en directorios del API
	''' </summary>
	Public Iterator Function AllDirectoryDatas() As IEnumerable(Of ApiData)
		For Each rec In AllResources()
			For Each Data As ApiData In rec.AllDatas()
				' Only directory datas are yielded; other datas are skipped.
				If Data.IsDirectory Then Yield Data Else Continue For
			Next
		Next
	End Function

End Class
