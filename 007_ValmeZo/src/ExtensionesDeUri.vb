Imports System.Net.Http
Imports System.Runtime.CompilerServices
Imports ValmeZoCS
Imports ValmeZo.Language
Imports Sydadex.Sql
Public Module ExtensionesDeUri

    Private Const SearchParameter As String = "q"
    ''' <summary>
    ''' This is the placeholder base used to resolve relative addresses.
    ''' </summary>
    Private ReadOnly DummyAbsolute As New Uri("http://dummy.com")

#Region "Url"

    Public Function ToHttps(uri As Uri) As Uri
        If uri.IsHttps Then Return uri
        Return String.Format("https:{0}", uri.ToString.SecondPartSplit(":")).NoTranslate.ToUri
    End Function

    <Extension>
    Public Function AddCssQuery(uri As Uri, cssYaml As String) As Uri
        Dim valores = cssYaml.CssYamlToValues
        Return uri.AddQuery(valores)
    End Function

    <Extension>
    Public Function AddQuery(uri As Uri, values As IEnumerable(Of KeyValuePair(Of String, String))) As Uri
        ' Pairs are applied in order, so a later pair with the same key overwrites an earlier one.
        ' Nothing adds no pairs.
        For Each value In values.EmptyIfNull()
            uri = uri.AddQuery(value.Key, value.Value)
        Next
        Return uri
    End Function

    <Extension>
    Public Function ContainsQueryStringKey(uri As Uri, key As String) As Boolean
        Return QueryParametersDictionary(uri).ContainsKey(key)
    End Function

    ''' <summary>
    ''' Agrega una clave-valor como query parameter
    ''' </summary>
    ''' <param name="uri"></param>
    ''' <param name="name"></param>
    ''' <param name="value"></param>
    ''' <returns></returns>
    <Extension>
    Public Function AddQuery(uri As Uri, name As String, value As String) As Uri
        If Not uri.IsAbsoluteUri Then
            Dim dummyBase = "http://xx.com/"
            Dim result = (New Uri(dummyBase & uri.ToString)).AddQuery(name, value).ToString.Substring(dummyBase.Length)
            Return New Uri(result, UriKind.Relative)

        End If
        Dim builder = New UriBuilder(uri)
        Dim parameters = QueryParametersDictionary(uri)

        ' Removing first makes a repeated name replace the old value instead of failing in
        ' Dictionary.Add.
        parameters.RemoveIfExists(name)
        parameters.Add(name, value)

        ' Assigning Query replaces the whole query string, so every pair is written again,
        ' encoded, from the dictionary.
        builder.Query = parameters.Select(Function(item) $"{item.Key.UrlQueryParameterEncode}={item.Value.UrlQueryParameterEncode}").Join("&")

        Return builder.Uri

    End Function

    <Extension>
    Public Function QueryStringDictionary(uri As Uri) As StringDictionary(Of String)
        Dim result = New StringDictionary(Of String)
        For Each item In QueryParametersDictionary(uri)
            result.Add(item.Key, item.Value)
        Next
        Return result
    End Function
    <Extension>
    Public Function QueryParametersDictionary(uri As Uri) As Dictionary(Of String, String)
        Dim result = New Dictionary(Of String, String)
        For Each item In QueryValues(uri)
            ' Dictionary.Add throws when a key appears twice in the query. Keys are compared
            ' case-sensitively.
            result.Add(item.Key, item.Value)
        Next
        Return result

    End Function

    <DebuggerHidden>
    <Extension>
    Public Function GetQueryParameter(Of T)(uri As Uri, key As String, defaultValue As T) As T
        If Not QueryParametersDictionary(uri).ContainsKey(key) Then Return defaultValue
        ' The fallback passed to ConvertTo is Nothing, so defaultValue applies only when the key
        ' is absent, not when the value fails to convert.
        Return GetParameter(uri, key).ConvertTo(Of T)(Nothing)
    End Function

    <DebuggerHidden>
    <Extension>
    Public Function GetParameter(Uri As Uri, key As String) As String
        Return QueryParametersDictionary(Uri).GetIfExists(key)
    End Function

    <Extension>
    Public Function RemoveParameter(Uri As Uri, name As String) As Uri
        Dim dic = QueryParametersDictionary(Uri)
        If dic.ContainsKey(name) Then
            ' The anchor is read before the query and anchor are stripped and is appended again at
            ' the end, so it survives the removal.
            Dim anchor = GetAnchor(Uri)
            RemoveQueryAndAnchor(Uri)
            dic.Remove(name)
            Dim queryAgain = AddQuery(RemoveQueryAndAnchor(Uri), dic)
            Return AddAnchor(queryAgain, anchor)
        End If
        Return Uri
    End Function

    ''' <summary>
    ''' Compares AbsolutePath with absolutePath using TrimEndString("/")
    ''' </summary>
    ''' <param name="uri"></param>
    ''' <param name="absolutePath">if not contains "/", it will be added internally</param>
    ''' <returns></returns>
    <Extension>
    Public Function IsPath(uri As Uri, absolutePath As String) As Boolean
        If absolutePath Is Nothing Then
            absolutePath = "/"
        ElseIf Not absolutePath.StartsWith("/") Then
            absolutePath = "/" & absolutePath
        End If
        ' A trailing slash is ignored on both sides, Nothing means the root, and a missing leading
        ' slash is added. "docs/" therefore matches "/docs".
        Return uri.AbsolutePath = absolutePath OrElse (uri.AbsolutePath.TrimEndString("/") = absolutePath.TrimEndString("/"))
    End Function

    ''' <summary>
    ''' 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    '''For relative Uris it won't work.
    ''' For example, for ""Uri.FullName("son",UriKind.Relative)" the expected result should be the same as the input (son)
    ''' </remarks>
    <Extension> Public Function FullName(uri As Uri) As String
        Return uri.ToString
    End Function
    <Extension> Public Function RemoveAnchor(url As Uri) As Uri
        ' HasAnchor is declared As String, hence the CBool.
        If CBool(url.HasAnchor) Then Return url.ToString.Split("#").First.ToUri
        Return url
    End Function

    <Extension> Public Function ChangeProtocol(url As Uri, protocol As String) As Uri
        Dim host = url.FullHost
        Dim path = url.AbsolutePath
        ' Only the host, a non-default port, the path and the anchor carry over. The query string
        ' is dropped.
        Return New Uri(String.Format("{0}://{1}", protocol, host)).CombineUrl(path).AddAnchor(url.GetAnchor)
    End Function

    <Extension> Public Function AbsolutePathWithoutQueryString(url As Uri) As String
        Return url.RemoveAnchor.ToString.Split("?").First
    End Function

    <Extension>
    Public Function RemoveQueryAndAnchor(url As Uri) As Uri
        Return url.AbsolutePathWithoutQueryString.ToUri
    End Function

    ''' <summary>
    ''' If the Anchor defined in Url.Segments.last has a value
    ''' For example:
    '''   //server/path/#anchor
    '''certainly the result will be true.
    '''
    '''   //server/path/#
    ''' the result will be false.
    ''' </summary>
    ''' <param name="url"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension>
    Public Function HasAnchor(url As Uri) As String
        Return Not GetAnchor(url).IsNullOrEmpty
    End Function

    <Extension> Public Function GetAnchor(url As Uri) As String

        Dim text = url.ToString
        If text.Contains("#"c) Then
            Return text.Substring(text.FindString("#") - 1)
        Else
            Return ""
        End If

    End Function

    <Extension>
    Public Function AddAnchor(url As Uri, anchor As String) As Uri
        ' The anchor is accepted with or without a leading "#". Nothing or empty leaves the
        ' address unchanged.
        anchor = anchor?.TrimStart("#"c)
        If anchor.IsNullOrEmpty Then Return url
        Return String.Format("{0}#{1}", url, anchor).ToUri
    End Function

    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="url"></param>
    ''' <returns></returns>
    ''' <remarks>Query string + anchor if exists
    '''  v.g.: ?a=b#c
    ''' </remarks>
    <Extension> Public Function GetQueryAndAnchor(url As Uri) As String
        Return (url.GetQueryPart & GetAnchor(url))
    End Function
    <Extension> Public Function GetPathQueryAndAnchor(url As Uri) As String
        If url.IsAbsoluteUri Then
            Dim anchor As String = ""
            If url.ToString.Contains("#"c) Then
                anchor = url.ToString.Substring(url.ToString.FindString("#") - 1)
            End If
            ' Relative input is first resolved under the placeholder host, so the result always
            ' starts with "/".
            Return url.PathAndQuery & anchor
        End If
        Return url.ToAbsoluteUri.GetPathQueryAndAnchor
    End Function

    ''' <summary>
    ''' Relative if not exists, an absolute Uri extracting segment if exists
    ''' </summary>
    ''' <param name="uri"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension>
    Public Function DirectoryUri(uri As Uri) As Uri
        ' The root has no parent directory, so Nothing is returned.
        If uri.AbsolutePath = "/" Then Return Nothing
        Return New Uri(uri.ToString.PathDirectory)
    End Function

    ''' <summary>
    ''' Ensures the Uri ends with a slash
    ''' </summary>
    ''' <param name="absoluteUri"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension>
    Public Function ToDirectoryUri(absoluteUri As Uri) As Uri
        If Not absoluteUri.IsDirectoryUri Then Return New Uri(absoluteUri.ToString & "/")
        Return absoluteUri
    End Function

    ''' <summary>
    ''' not file extension (Get Method)
    ''' </summary>
    ''' <param name="url"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension>
    Public Function IsDirectoryUri(url As Uri) As Boolean
        Dim absPath = GetAbsolutePath(url)
        ' GetAbsolutePath trims the leading slash, so the root gives "" and counts as a directory.
        Return absPath = String.Empty OrElse absPath.EndsWith("/")
    End Function

    ''' <summary>
    ''' Checks if the Uri has the "#" character as first character
    ''' </summary>
    ''' <param name="url"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension>
    Public Function IsInternal(url As Uri) As Boolean
        ' Only relative addresses that start with "#" count. An absolute address with an anchor
        ' does not.
        Return Not url.IsAbsoluteUri AndAlso url.ToString.StartsWith("#")
    End Function

#Region "Combine"
    ''' <summary>
    ''' Use this extensions if you are sure the path c
    ''' </summary>
    ''' <param name="url"></param>
    ''' <param name="path"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension>
    Public Function CombineUrl(url As Uri, path As String) As Uri
        If url.IsAbsoluteUri Then Return New Uri(url.ToDirectoryUri, path)
        Dim dummy As New Uri("http://www.dummy.com")
        ' Relative input is resolved under a placeholder host and the host is dropped afterwards.
        ' "docs" plus "a.html" gives "docs/a.html", and "/docs" plus "a.html" gives
        ' "/docs/a.html".
        dummy = New Uri(dummy, url.ToString.TrimEnd("/"c) & "/")
        dummy = New Uri(dummy, path)
        ' The leading slash that placeholder resolution adds is removed again, so that input which
        ' was not rooted stays unrooted.
        If Not url.ToString.StartsWith("/") Then
            Return New Uri(dummy.GetPathQueryAndAnchor.TrimStart("/"c), UriKind.Relative)
        End If
        Return New Uri(dummy.GetPathQueryAndAnchor, UriKind.Relative)

    End Function
    ''' <summary>
    ''' Combines the Uri with the relative Uri that represents a path
    ''' </summary>
    ''' <param name="url"></param>
    ''' <param name="relativeUrl"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension>
    Public Function CombineUrl(url As Uri, relativeUrl As Uri) As Uri
        If Not relativeUrl.IsRelativeUri Then Return url.CombineUrl(relativeUrl.ToString)
        Return Nothing
    End Function
#End Region

    ''' <summary>
    ''' Check if Uri is form "/Directory/Path"
    ''' </summary>
    ''' <param name="uri"></param>
    ''' <returns></returns>
    <Extension> Public Function IsRelativeFromRoot(uri As Uri) As Boolean
        Dim direc = uri.ToString.Left(2)
        ' Left(2) is tested only for a leading "/", so "//host/x" also counts here, unlike
        ' IsUriRelativeToRoot.
        Return uri.IsRelativeUri AndAlso direc.StartsWith("/")
    End Function

    <Extension>
    Private Function ToAbsoluteUri(url As Uri) As Uri
        ' Nothing and relative addresses are resolved against the placeholder host. Only the path,
        ' query and fragment of the result are meaningful.
        If url Is Nothing Then Return DummyAbsolute
        If url.IsAbsoluteUri Then Return url
        Return New Uri(DummyAbsolute, url.ToString)
    End Function

    <Extension> Public Function GetQueryPart(url As Uri) As String
        Return url.ToAbsoluteUri.Query
    End Function

    <Extension> Public Function GetSegments(Uri As Uri) As IEnumerable(Of String)
        If Uri Is Nothing Then Return New String() {""}

        If Uri.IsAbsoluteUri Then
            Return Uri.GetAbsolutePath.UrlDecode.Split("/")
        End If

        ' Backslashes become slashes and leading slashes are trimmed. Query and anchor are cut
        ' off, and "." segments are dropped. Example: "./img/a.png?x=1" gives "img", "a.png".
        Dim parts = FixSlashes(Uri.ToString).Split("?").First.Split("#").First.Split("/")
        Dim result = parts.Where(Function(s) s <> ".")
        ' The result always holds at least one element, so GetFilename can call Last without
        ' failing.
        If result.Count = 0 Then Return New String() {String.Empty}
        Return result
    End Function

    Private Function FixSlashes(relativeUri As String) As String
        Return relativeUri.Replace("\", "/").TrimStart("/"c)
    End Function

    ''' <summary>
    ''' return an NullException if the Url has not a file
    ''' </summary>
    ''' <param name="Uri"></param>
    ''' <returns></returns>
    <Extension>
    Public Function GetFilename(Uri As Uri) As String
        ' For an address ending in "/" the last segment is "". IsSelfUri depends on this.
        Return Uri.GetSegments.Last
    End Function

    ''' <summary>
    ''' Returns TRUE if the extension belongs to jpg or png formats
    ''' </summary>
    ''' <param name="uri"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension>
    Public Function IsImage(uri As Uri) As Boolean
        ' Only ".jpg" and ".png" count, in any case. ".jpeg" does not.
        Return uri.GetFilename.Split(".").Last.ToUpper.IsIn("JPG", "PNG")
    End Function

    ''' <summary>
    ''' Returns the AbSolute path.
    ''' If it is a relative path, assumes an absolute path using a dummy host
    ''' </summary>
    ''' <param name="Uri"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension>
    Public Function GetAbsolutePath(Uri As Uri) As String
        Return Uri.ToAbsoluteUri.AbsolutePath.Replace("\", "/").TrimStart("/"c).UrlDecode()
    End Function

    ''' <summary>
    ''' Returns the containing directory
    ''' </summary>
    ''' <param name="Uri"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension>
    Public Function GetDirectory(Uri As Uri) As String
        ' Example: "a/b/c.txt" gives "a/b".
        Return Uri.GetSegments().AllButLast().Join("/")
    End Function
    ''' <summary>
    ''' Returns the containing directory name
    ''' </summary>
    ''' <param name="Uri"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension>
    Public Function GetDirectoryName(Uri As Uri) As String
        Return Uri.GetDirectory.Split("/").Last
    End Function

    <Extension>
    Public Function GetFileNameWithoutExtension(Uri As Uri) As String
        Return System.IO.Path.GetFileNameWithoutExtension(GetFilename(Uri))
    End Function
    <Extension>
    Public Function GetExtension(Uri As Uri) As String
        Return System.IO.Path.GetExtension(GetFilename(Uri))
    End Function

    <Extension>
    Public Function IsSelfUri(Uri As Uri) As Boolean
        Return Uri.GetFilename = String.Empty
    End Function

    <Extension> Public Function AttachQueryToFileName(uri As Uri) As Uri
        Return AttachQueryToFileName(uri, GetQueryPart(uri))
    End Function

    <Extension> Public Function AttachExtensionToFileName(uri As Uri) As Uri
        Dim filePath As PathString = CType(uri.ToString, PathString)
        If Not System.IO.Path.HasExtension(uri.ToString) Then Return (uri.ToString & ".html").ToUri
        Return uri
    End Function

    ''' <summary>
    ''' Agrega al nombre del archivo de la Uri un Hash MD5 de la query, conservando la extensión y el ancla.
    ''' </summary>
    ''' <param name="uri"></param>
    ''' <param name="query">Query cuyo hash se agrega al nombre</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension> Public Function AttachQueryToFileName(uri As Uri, query As String) As Uri
        If query.IsNullOrEmpty Then Return uri
        ' The query is hashed as given. The one-argument overload passes GetQueryPart, which
        ' starts with "?", so callers must include the "?" to get the same name. Example:
        ' "page.html?id=3" becomes "page--" plus 8 hash characters plus ".html".
        Dim hash = "--" & query.MD5.Left(8)
        Dim filename = GetFileNameWithoutExtension(uri) & hash & GetExtension(uri) & GetAnchor(uri)
        If uri.IsAbsoluteUri Then
            ' Resolving the new name against the address replaces its last segment and drops the
            ' original query.
            Return New Uri(uri, filename)
        End If
        Dim parts = uri.GetSegments.AllButLast.Concat({filename})
        Return String.Join("/", parts).ToUri
    End Function

    <Extension>
    Public Function AbsolutePathString(uri As Uri) As PathString
        Return uri.GetAbsolutePath.ToPathString
    End Function

    <Extension>
    Public Function ToUriLocation(uri As Uri) As UriLocation
        ' AbsoluteUri throws InvalidOperationException for a relative address.
        Return New UriLocation(uri.AbsoluteUri)
    End Function
    <Extension()>
    Public Function GetServerPart(uri As Uri) As String
        Return String.Format("{0}://{1}", uri.Scheme, uri.Authority)
    End Function

    <Extension()>
    Public Function LocalFile(uri As Uri) As IO.FileInfo
        Dim result = SydadexDirectories.TempDirectory.CombineDirectory(uri.Host).Combine(uri.LocalPath.TrimStartingSlash())
        ' This creates the per-host folder under the temporary directory as a side effect.
        result.Directory.CreateIfNotExists()
        Return result
    End Function

    ''' <summary>
    ''' True : Uri is access<br></br>
    ''' False : Expection since TryStatusCode
    ''' </summary>
    ''' <param name="uri"></param>
    ''' <returns></returns>
    <Extension>
    Public Function Accesible(uri As Uri) As Boolean
        ' Only 200 counts. Other success codes return False.
        Return uri.TryStatusCode() = Net.HttpStatusCode.OK
    End Function

    <Extension>
    Public Function DistinctUris(uris As IEnumerable(Of Uri)) As IEnumerable(Of Uri)
        ' Addresses are compared by their ToString text and parsed again, and the result is
        ' materialized as a list.
        Return uris.Select(Function(u) New With {u, .path = u.ToString}).Select(Function(a) a.path).Distinct().Select(Function(x) x.ToUri).ToList()
    End Function

    <Extension>
    Public Function FullHost(uri As Uri) As String
        ' The port is kept only when it is not the scheme's default, so ChangeProtocol carries
        ' over ports such as 8080.
        Return If(uri.IsDefaultPort, uri.Host, uri.HostAndPort)
    End Function
    <Extension>
    Public Function FullHostWithProtocol(uri As Uri) As String
        Return String.Format("{0}://{1}", uri.Scheme, uri.FullHost)
    End Function
    <Extension>
    Public Function HostAndPort(uri As Uri) As String
        Return If(uri.Port = -1, String.Format("{0}", uri.Host), String.Format("{0}:{1}", uri.Host, uri.Port))
    End Function
    <Extension>
    Public Function IsWellFormedAbsoluteUri(uri As Uri) As Boolean
        ' Nothing gives False instead of throwing.
        Return uri IsNot Nothing AndAlso uri.IsWellFormedOriginalString AndAlso uri.IsAbsoluteUri
    End Function


    ''' <summary>
    ''' Returns 'url' with the protocol, host 
    ''' </summary>
    ''' <param name="url"></param>
    ''' <returns></returns>
    <Extension>
    Public Function RootUri(url As Uri) As Uri
        Select Case url.Port
            Case Is <= 0
                Return String.Format("{0}://{1}", url.Scheme, url.Host).ToUri
            Case Else
                Return String.Format("{0}://{1}:{2}", url.Scheme, url.Host, url.Port).ToUri
        End Select
    End Function

    <Extension>
    Public Function SegmentAt(uri As Uri, segmentNumber As Integer) As String
        ' Segments are zero-based and the leading slash is already removed. An index past the end
        ' gives Nothing.
        Return PathSegments(uri).Skip(segmentNumber).FirstOrDefault
    End Function

    <Extension>
    Public Function PathSegments(uri As Uri) As IEnumerable(Of String)
        Return uri.AbsolutePath _
            .TrimStartingSlash _
            .Split("/") _
            .Select(Function(segment) segment.UrlDecode) _
            .ToList
    End Function

    <Extension>
    Public Function SegmentsCount(uri As Uri) As Integer
        ' Empty segments, such as the one a trailing slash produces, are not counted.
        Return PathSegments(uri).SkipEmpties.Count
    End Function

    <Extension>
    Public Function IsGithubHost(uri As Uri) As Boolean
        Return uri.IsHttps AndAlso uri.Host = "github.com"
    End Function
    <Extension>
    Public Function IsHttps(uri As Uri) As Boolean
        Return uri.Scheme.EsEquivalente("https")
    End Function

    <Extension>
    Public Function IsHttp(uri As Uri) As Boolean
        Return uri.Scheme.EsEquivalente("http")
    End Function

    ''' <summary>
    ''' Returns true for the discussions of a GitHub repository, v.g.:
    ''' https://github.com/{owner}/{repository}/discussions/{number}
    ''' </summary>
    ''' <param name="uri"></param>
    ''' <returns></returns>
    <Extension>
    Public Function IsGithubDiscussions(uri As Uri) As Boolean
        Dim count = uri.SegmentsCount
        If Not uri.IsGithubHost Then Return False
        If uri.SegmentAt(2) <> "discussions" Then Return False
        ' The segments are owner/repo/discussions, optionally followed by a numeric id or by
        ' "categories" and a name.
        If count = 3 Then Return True
        If count = 4 Then Return uri.SegmentAt(3).IsIntegerString
        If count = 5 Then Return uri.SegmentAt(3) = "categories"
        Return False
    End Function

    ''' <summary>
    ''' Returns true for two kind of Uris:
    ''' A) A specific file:
    ''' https://github.com/{owner}/{repository}/blob/{branch}/{path}
    ''' 
    ''' B) A directory:
    ''' https://github.com/{owner}/{repository}/tree/{branch}/{path}
    ''' https://github.com/{owner}/{repository}
    ''' </summary>
    ''' <param name="uri"></param>
    ''' <returns></returns>
    <Extension>
    Public Function IsGithubBlob(uri As Uri) As Boolean
        Dim count = uri.SegmentsCount
        If Not uri.IsGithubHost Then Return False
        ' Two segments are owner and repo, the repository root. "blob" needs at least a branch
        ' after it.
        If count = 2 Then Return True ' The github proyect
        If uri.SegmentAt(2) = "blob" And count > 3 Then Return True
        If uri.SegmentAt(2) = "tree" And count > 2 Then Return True

        Return False
    End Function

    ''' <summary>
    ''' if has filestore:// protocol
    ''' </summary>
    ''' <param name="uri"></param>
    ''' <returns></returns>
    <Extension>
    Public Function HasFileStoreProtocol(uri As Uri) As Boolean
        Return IsCustomProtocol(uri, CustomProtocols.filestore)
    End Function

    ''' <summary>
    ''' if has s3:// protocol
    ''' </summary>
    ''' <param name="uri"></param>
    ''' <returns></returns>
    <Extension>
    Public Function HasAmazonProtocol(uri As Uri) As Boolean
        Return IsCustomProtocol(uri, CustomProtocols.s3)
    End Function

    ''' <summary>
    ''' if has gitlocal:// protocol
    ''' </summary>
    ''' <param name="uri"></param>
    ''' <returns></returns>
    <Extension>
    Public Function HasGitLocalProtocol(uri As Uri) As Boolean
        Return IsCustomProtocol(uri, CustomProtocols.gitlocal)
    End Function

    ''' <summary>
    ''' if has github:// protocol
    ''' </summary>
    ''' <param name="uri"></param>
    ''' <returns></returns>
    <Extension>
    Public Function HasGithubProtocol(uri As Uri) As Boolean
        Return IsCustomProtocol(uri, CustomProtocols.github)
    End Function

    Private Function IsCustomProtocol(uri As Uri, protocol As CustomProtocols) As Boolean
        Dim current = uri.CustomProtocol
        Return current.HasValue AndAlso current.Value = protocol
    End Function

    ''' <summary>
    ''' Compares the scheme with the enumeration "CustomProtocols" used as protocol in the project
    ''' </summary>
    ''' <param name="uri"></param>
    ''' <returns></returns>
    <Extension>
    Public Function CustomProtocol(uri As Uri) As CustomProtocols?
        If uri Is Nothing Then Return Nothing
        ' The first enum value whose name matches the scheme wins. A Nothing address gives
        ' Nothing.
        For Each item In CoreModule.GetEnumValues(Of CustomProtocols)()
            If item.ToString.EsEquivalente(uri.Scheme) Then Return item
        Next
        Return Nothing
    End Function
    <Extension>
    Public Function ToFileLocation(uri As Uri) As FileLocation
        Return uri.ToFileLocation(Nothing)
    End Function

    <Extension>
    Public Function ToFileLocation(uri As Uri, engine As EngineContext) As FileLocation
        If uri Is Nothing Then Return Nothing

        If uri.HasFileStoreProtocol Then
            Return engine.GetFileStoreByName(uri.Host).DirectoryLocation(engine).Combine(uri.PathAndQuery.TrimStartingSlash)
        End If
        Return If(MarkedLocation(Of FileLocation)(uri), uri.ConvertTo(Of FileLocation)(Nothing))
    End Function

    ''' <summary>
    ''' The location class marked with the address's custom protocol (MarkAttribute(CustomProtocols.s3, gitlocal,
    ''' github...), the plug-ins' locations among them) built from the address; Nothing when no class has the mark.
    ''' </summary>
    Private Function MarkedLocation(Of T As Class)(uri As Uri) As T
        Dim protocol = uri.CustomProtocol
        If protocol Is Nothing Then Return Nothing
        Dim located = GetType(T).ConcreteTypeWithMark(protocol.Value)
        If located Is Nothing Then Return Nothing
        For Each argument In New Object() {uri, uri.ToString}
            Dim constructor = located.GetConstructors.FirstOrDefault(Function(c) c.GetParameters.Length > 0 AndAlso c.GetParameters(0).ParameterType Is argument.GetType AndAlso c.GetParameters.Skip(1).All(Function(p) p.IsOptional))
            If constructor IsNot Nothing Then Return CType(constructor.Invoke({argument}.Concat(constructor.GetParameters.Skip(1).Select(Function(p) p.DefaultValue)).ToArray), T)
        Next
        Return Nothing
    End Function

    <Extension>
    Public Function ToDirectoryLocation(uri As Uri, engine As EngineContext) As IDirectoryLocation
        If engine IsNot Nothing AndAlso uri.HasFileStoreProtocol Then
            Return engine.GetFileStoreByName(uri.Host).DirectoryLocation(engine).CombineDirectory(uri.PathAndQuery.TrimStartingSlash)
        End If
        If uri.IsFile Then Return New DirectoryInfoLocation(uri.LocalPath)
        Return If(MarkedLocation(Of IDirectoryLocation)(uri), uri.ConvertTo(Of IDirectoryLocation)(Nothing))
    End Function
    <Extension>
    Public Function ToDirectoryLocation(uri As Uri) As IDirectoryLocation
        If uri.IsFile Then Return New DirectoryInfoLocation(uri.LocalPath)
        Return If(MarkedLocation(Of IDirectoryLocation)(uri), uri.ConvertTo(Of IDirectoryLocation)(Nothing))
    End Function

    <Extension>
    Public Function Redirection302(uri As Uri) As Uri
        Dim handler As New HttpClientHandler() With {
            .AllowAutoRedirect = False
        }
        Dim client As New HttpClient(handler)
        Dim response = client.GetAsync(uri).SyncResult
        ' Automatic redirects are off, so a 302 reaches this line instead of being followed. Only
        ' 302 returns its Location, which may be relative. Other success codes return Nothing.
        If response.StatusCode = Net.HttpStatusCode.Found Then Return response.Headers.Location
        response.AssertSuccessStatusCode
        Return Nothing
    End Function

    <Extension>
    Public Function IsUriRelativeToRoot(uri As Uri)
        If uri.IsAbsoluteUri Then Return False
        Dim s = uri.ToString
        ' A leading "//" is excluded because it starts a scheme-relative address that carries a
        ' host.
        Return s.StartsWith("/") And Not s.StartsWith("//")
    End Function

    ''' <summary>
    ''' Returns TRUE if there is no exception when trying to download the content of the page
    ''' </summary>
    ''' <param name="Uri"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension>
    Public Function IsValidResponse(Uri As Uri, Optional msTimeout As Integer = 0) As Boolean
        ' Any exception, whether network, timeout or status, gives False. The whole body is
        ' downloaded.
        Try
            DownloadBytes(Uri, msTimeout.MiliseconsToTimeSpan)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    <Extension>
    Public Function HostName(uri As Uri) As String
        Dim list = uri.Host.Split(".")
        If list.Count = 1 Then Return Nothing

        Return list.ElementAt(list.Length - 2)
    End Function
    <Extension>
    Public Function HostNameAndDomain(uri As Uri) As String
        Dim list = uri.Host.Split(".")
        If list.Count = 1 Then Return Nothing

        Return String.Format("{0}.{1}", list.ElementAt(list.Length - 2), list.ElementAt(list.Length - 1))
    End Function

    <Extension>
    Public Function ToMovedPermanently301ResponseMessage(uri As Uri) As HttpResponseMessage
        Return uri.ToLocationResponseMessage(Net.HttpStatusCode.Moved)
    End Function
    <Extension>
    Public Function ToRedirect302ResponseMessage(uri As Uri) As HttpResponseMessage
        Return uri.ToLocationResponseMessage(Net.HttpStatusCode.Found)
    End Function
    <Extension>
    Private Function ToLocationResponseMessage(uri As Uri, status As Net.HttpStatusCode) As HttpResponseMessage
        Dim result = New HttpResponseMessage() With {
            .StatusCode = status
        }
        result.Headers.Location = uri
        Return result
    End Function

    ''' <summary>
    ''' Categories:<br></br>
    ''' a) Youtube<br></br>
    ''' b) Vimeo<br></br>
    ''' c) File according to extension
    ''' </summary>
    ''' <param name="uri"></param>
    ''' <returns></returns>
    <Extension>
    Public Function VideoType(uri As Uri) As VideoUriType
        Dim possibleProvider As String = Nothing
        If uri.IsAbsoluteUri AndAlso uri.Host IsNot Nothing Then
            possibleProvider = CoreModule.Try(Function() uri.HostName(), Nothing)
        End If
        If possibleProvider IsNot Nothing Then
            If possibleProvider.EsEquivalente("youtube") OrElse uri.HostNameAndDomain.EsEquivalente("youtu.be") Then Return VideoUriType.Youtube
        End If
        If possibleProvider IsNot Nothing AndAlso uri.HostName.EsEquivalente("vimeo") Then Return VideoUriType.Vimeo
        ' Provider checks run first, so a YouTube or Vimeo address ending in ".mp4" is still
        ' classed by provider.
        If uri.GetFilename.IsNotNullOrEmpty AndAlso {"mp4", "avi"}.ContainsInsensitive(uri.GetFilename.Split(".").Last) Then Return VideoUriType.File
        Return VideoUriType.Unknown
    End Function
    <Extension>
    Public Function IsVideoUri(uri As Uri) As Boolean
        Return uri.VideoType <> VideoUriType.Unknown
    End Function
    <Extension>
    Public Function IsYouTubeVideo(uri As Uri) As Boolean
        Return uri.YouTubeVideoId() IsNot Nothing
    End Function
    <Extension>
    Public Function YouTubeVideoId(uri As Uri) As String
        If uri Is Nothing OrElse uri.VideoType <> VideoUriType.Youtube Then Return Nothing
        ' The id comes only from the "v" parameter. Short youtu.be links are classed Youtube but
        ' yield Nothing here, so IsYouTubeVideo is False for them.
        Return uri.QueryParametersDictionary().GetIfExists("v")
    End Function

    <Extension>
    Public Function IsAmazonS3Location(uri As Uri) As Boolean
        Dim possibleBucket = uri.SegmentAt(0)
        Dim parts = uri.Host.Split(".").ToList.Reversed.ToList
        If Not uri.IsHttps Then Return False
        If parts.Count < 4 Then Return False
        If parts.Take(2).Join(".") <> "com.amazonaws" Then Return False
        ' parts is reversed, so Last is the first label of the host.
        If parts.Last = "cognito-idp" Then Return False
        ' An address that carries any query parameter is rejected.
        If Not uri.QueryParametersDictionary().IsNullOrEmpty Then Return False
        ' The host labels are read reversed. "bucket.s3.us-east-1.amazonaws.com" gives com,
        ' amazonaws, us-east-1, s3, bucket: five labels with "s3" fourth.
        If parts.ElementAt(3) = "s3" AndAlso parts.Count = 5 Then Return True

        ' Four labels such as "s3.us-east-1.amazonaws.com" are path-style, with the bucket as the
        ' first path segment.
        If parts.Count = 4 And possibleBucket IsNot Nothing Then Return True

        Return False

    End Function

    ''' <summary>
    ''' Returns TRUE if the URL follow next structure:<br></br>
    ''' https://#AccountId.r2.cloudflarestorage.com/#BucketName/#Path<br></br>
    ''' Example:<br></br>
    ''' https://2cd.r2.cloudflarestorage.com/backups-qa/master.tar.gz<br></br>
    ''' </summary>
    ''' <param name="uri"></param>
    ''' <returns></returns>
    <Extension>
    Public Function IsGenericS3Location(uri As Uri) As Boolean
        Dim possibleBucket = uri.PathSegments.FirstOrDefault
        ' The last three host labels must be r2.cloudflarestorage.com, compared after ToLower.
        Return uri.Host.Split(".").ToList.Reversed.Take(3).Join(".").ToLower = "com.cloudflarestorage.r2" And possibleBucket IsNot Nothing
    End Function

    <Extension>
    Public Function IsFileScheme(uri As Uri) As Boolean
        Return uri.Scheme = "file"
    End Function

    ''' <summary>
    ''' https://learn.microsoft.com/en-us/dotnet/api/system.uri.makerelativeuri
    ''' if the base is https://www.contoso.com/ and the URI https://www.contoso.com/apps/games/antialias.asp, then the this extension will return only “apps/games/antialias.asp”. 
    ''' with Inside as the child url you should call some like
    ''' Dim relativeUrl=Uri.RelativePath(somebaseurl)
    ''' when somebaseurl = "https://www.contoso.com/apps/games/" this method returns /antialias.asp
    ''' </summary>
    ''' <param name="baseUri"></param>
    ''' <param name="inside"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension>
    Public Function RelativePath(baseUri As Uri, inside As Uri) As String
        If baseUri Is Nothing Then Throw New ArgumentNullException("baseUri")
        If inside Is Nothing Then Throw New ArgumentNullException("inside")
        If baseUri.Scheme <> inside.Scheme OrElse baseUri.Host <> inside.Host Then
            Throw New InvalidOperationException(Literals.BothUrisMustHaveTheSameSchemeAndHost)
        End If

        ' Path segments relativos al “raíz” de la API
        Dim basePathParts = baseUri.PathSegments.SkipEmpties
        Dim pathParts = inside.PathSegments

        ' La inside debe estar bajo la baseUri; de lo contrario:
        If pathParts.Count < basePathParts.Count OrElse Not pathParts.Take(basePathParts.Count).SequenceEqual(basePathParts, StringComparer.OrdinalIgnoreCase) Then
            Throw New InvalidOperationException(String.Format(Literals.TheParameterBetweenQuotesUrlisNotInsideTheBaseUrl, "inside"))
        End If

        ' Lo que queda después de la inside forma la relativa.
        Dim relativeSegments = pathParts.Skip(basePathParts.Count)
        Return String.Join("/", relativeSegments)
    End Function

    <Extension>
    Public Function SearchExpressions(items As IEnumerable(Of KeyValuePair(Of String, String)), params As IEnumerable(Of ApiSearchParameter)) As IEnumerable(Of IExpression)
        Dim result = New List(Of IExpression)

        ' Es just por si entra el catch y necesito el nombre para mostrar un mensaje de validación
        Dim key As String = "q"

        Try
            For Each value In GetValues(items, "q")
                ' Every "q" value becomes its own search expression.
                result.Add(value.SearchPredicateToRenreVo(params).ToExpression(Nothing))
            Next

            For Each param In params.EmptyIfNull
                ' key follows the parameter being processed, so the wrapped error names the
                ' failing filter. While the "q" values are parsed it stays "q".
                key = param.Name
                Dim dicValues = items.GetValues(param.Name)
                ' An expression is requested for every declared parameter, even one with no
                ' values. Nulls are removed by SkipNulls.
                result.Add(param.GetPredicateExpression(dicValues))
            Next

            Return result.SkipNulls
        Catch ex As Exception
            Throw New SydadexException($"{Literals.TheSearchFilterContainsSomeError}: {key} ", ex, False)
        End Try
    End Function

    <Extension>
    Friend Function GetValues(items As IEnumerable(Of KeyValuePair(Of String, String)), key As String) As IEnumerable(Of String)
        Return items _
            .EmptyIfNull _
            .Where(Function(item) item.Key.EsEquivalente(key)) _
            .Select(Function(item) item.Value)
    End Function

    <Extension>
    Public Function JsonDeserialize(Of T)(uri As Uri) As T
        Dim stre = uri.DownloadString(CType(Nothing, HttpClientOptions))
        ' The download blocks the calling thread.
        Return stre.JsonDeserialize(Of T)
    End Function

    <DebuggerStepThrough>
    <Extension>
    Public Iterator Function QueryValues(uri As Uri) As IEnumerable(Of KeyValuePair(Of String, String))

        ' "&amp;" is turned back into "&" so that HTML-escaped addresses split into the right
        ' pairs. An empty query yields no pairs.
        Dim query = uri.GetQueryPart.Replace("&amp;", "&").NullIfEmpty
        If query Is Nothing Then Return
        query = query.TrimStart("?"c)
        Dim list = query.Split("&")

        For Each item In list
            ' Only the value is URL-decoded; the key is kept exactly as it appears in the address.
            Dim key = item.Split("=").First
            Dim value = item.SecondPartSplit("=").UrlDecode
            Yield New KeyValuePair(Of String, String)(key, value)
        Next
    End Function

#End Region

End Module
