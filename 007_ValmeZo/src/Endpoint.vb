' Endpoint describes one HTTP route of an API service: its path, method, checks and the JSON
' statements that build its reply. A request goes through GetResponse, which saves the payload,
' adds the route's variables to the engine and runs three checks as queries. Each check passes
' when its query returns at least one row. Only then are the statements run and the reply taken
' from the cache or from Response. The engine's parse variables are saved before each request or
' generation run and restored in a Finally, so each call leaves them as it found them. The same
' variable setup backs TypeScript and JSON-schema generation, and TypeScriptCode writes a client
' method for the route.
Imports System.Net
Imports System.Net.Http
Imports System.Text.Json
Imports System.Text.Json.Nodes
Imports System.Text.RegularExpressions
Imports Sydadex.Sql
Imports Microsoft.Data.SqlClient

<SDL("ENDPOINT")>
Partial Public Class Endpoint

    <NoSerialize>
    Public Property ApiService As ApiService
    Public Property Name As String
    Public Property Method As HttpMethod = HttpMethod.Get
    Public Property Summary As String
    Public Property Description As String
    Public Property AuthorizationQuery As IQueryStatement
    Public Property FoundQuery As IQueryStatement
    Public Property PayloadSchema As IJsonStatement
    Public Property Statements As IEnumerable(Of IStatement)


    Public Property Response As IJsonStatement
    Public Property MethodName As String
    Public Property Category As String
    Public Property AllowAnnonymousAccess As Boolean
    Public Property Cacheable As Boolean = False
    Public Property ParametersQuery As IQueryStatement

    Private Route As EndpointRoute
    <NoSerialize>
    Public ReadOnly Property ActualAllowAnnonymousAccess As Boolean
        Get
            ' With no owning ApiService, test runs treat the endpoint as open; anywhere else that
            ' state throws.
            If Me.ApiService Is Nothing Then

                If CurrentDomain.IsTesting Then Return True

                Throw New NotExpectedException
            End If

            ' A service with no authentication configuration makes every endpoint anonymous,
            ' whatever AllowAnnonymousAccess says.
            If Me.ApiService.AuthenticationConfiguration Is Nothing Then Return True

            Return AllowAnnonymousAccess

        End Get
    End Property

    Public ReadOnly Property Parameters As IEnumerable(Of EndpointRoute.Parameter)
        Get
            Return Route?.Parameters
        End Get
    End Property

    ''' <summary>
    ''' Each set parses the path anew into Route, which Match, Parameters,
    ''' PathWithoutTypedParameters and variable extraction all read, so Path must be set before any
    ''' of them is used.
    ''' </summary>
    Public Property Path As String
        Set(value As String)
            _Path = value

            Route = New EndpointRoute(_Path)
        End Set
        Get
            Return _Path
        End Get
    End Property

    <NoSerialize>
    Public ReadOnly Property PathWithoutTypedParameters As String
        Get
            Return Route?.PathWithoutTypedParameters
        End Get
    End Property

    Private _Path As String


    Public Function Match(requestedPath As String) As Boolean
        Return Route.Match(requestedPath)
    End Function

    ''' <summary>
    ''' Wraps the engine and its connection in a fresh transpile context for the overload below.
    ''' </summary>
    Public Function GetResponse(path As String, payload As JsonElement, engine As EngineContext) As HttpResponseMessage
        Dim context As New TranspileContext With {
            .EngineContext = engine,
            .Connection = engine.Connection
        }

        Return Me.GetResponse(path, payload, context)
    End Function

    Public Function GetResponse(path As String, payload As JsonElement, context As TranspileContext) As HttpResponseMessage
        Dim engine = CType(context.EngineContext, EngineContext)

        ' Runs before the checks, so the queries below execute with the payload already saved into
        ' the context.
        SaveVirtualStatements(PayloadSchema, payload, context)

        ' Snapshot of the current parse variables; the Finally puts it back, so route variables
        ' added for this request do not stay on the engine afterwards.
        Dim undefinedVariables = engine.ParseOptions?.Variables?.ToList
        Dim newVariables = Route.GetVariables(path)

        engine.AddParseVariables(newVariables)

        Try
            ' Order matters: the service-wide check gives 403, then the endpoint's own
            ' authorization gives 401, then the found query gives 404; statements run only once
            ' all three pass.
            If Me.IsForbidden(engine) Then
                Return Net.HttpStatusCode.Forbidden.ToTextResponseMessage(String.Format(Language.Literals.TheUserIsAuthenticatedButIsNotActiveInThisApplicationYouShouldConsultTheSystemAdministratorParenthesesUserIdParameter, engine?.Request?.UserId))
            End If

            If Not Me.IsAuthorized(engine) Then
                Return Net.HttpStatusCode.Unauthorized.ToTextResponseMessage
            End If

            If Not Me.IsFound(engine) Then
                Return Net.HttpStatusCode.NotFound.ToTextResponseMessage
            End If

            ' The service's search expressions for this request become deep predicates before the
            ' response is built.
            Dim extras = ApiService?.SearchExpressions(engine.Request)

            engine.AddDeepPredicates(extras)

            Return Me.GetResponse(context)
        Finally
            engine.ParseOptions.Variables = undefinedVariables
        End Try


    End Function

    Private Function GetResponse(context As TranspileContext) As HttpResponseMessage
        ' Statements run first, even when a cached copy is then returned.
        ExecuteStatements(context)

        Dim statementResponse = GetCachedResponse(context)
        If statementResponse IsNot Nothing Then Return statementResponse

        ' A text statement builds its own response message; any other Response is executed as JSON
        ' and sent as 200.
        If Me.Response?.DataItemType = DataItemType.TextStatement Then
            Return Me.Response?.Cast(Of IJsonDataItem).GetStatementResponseMessage(context)
        Else
            Dim json = Me.Response?.ExecuteJson(context)
            ' Only GET turns a missing JSON result into 404; other methods are not mapped to 404.
            If Me.Method = HttpMethod.Get And json Is Nothing Then
                Return Net.HttpStatusCode.NotFound.ToTextResponseMessage
            End If
            Return json.ToString.ToJsonResponse(Net.HttpStatusCode.OK)

        End If

    End Function

    Private Function GetCachedResponse(context As TranspileContext) As HttpResponseMessage
        Dim engine = CType(context.EngineContext, EngineContext)

        ' Nothing here means the caller builds the response normally; a cacheable endpoint must be
        ' GET.
        If Not Me.Cacheable Then Return Nothing

        NotExpectedException.Assert(Me.Method = HttpMethod.Get, "Problema imprevisto.")

        Dim path As String = engine.Request.Path
        Dim location = Me.ApiService.GetCacheLocation(path, engine)

        If location IsNot Nothing Then

            ' URI locations get the service's HTTP header before they are read.
            If TypeOf location Is UriLocation Then
                location.Cast(Of UriLocation).HttpHeader = Me.ApiService?.HttpHeader
            End If

            Dim json = location.TryReadAllText

            ' A read that gives Nothing falls back to building the response; a hit is sent as 200
            ' with a cache header added.
            Return If(json Is Nothing, Nothing, json.ToJsonResponse(Net.HttpStatusCode.OK).AddCacheHeader)
        End If

        Return Nothing

    End Function


    Private Sub ExecuteStatements(engine As TranspileContext)
        ' EmptyIfNull lets an endpoint with no statements skip this loop.
        For Each statement In Me.Statements.EmptyIfNull
            statement.ExecuteNonQuery(engine)
        Next
    End Sub

    Public Function TypeScriptType(context As TranspileContext) As String
        Return Me.TypeScriptType(Me.Response, context)
    End Function

    ''' <summary>
    ''' The TypeScript type of a statement's output (Response or PayloadSchema), its columns typed with the
    ''' endpoint's default variables set.
    ''' </summary>
    Private Function TypeScriptType(stm As IJsonStatement, context As TranspileContext) As String
        Return PrepareEngineAndExecute(context, Function(c) stm.GetTypeScriptType(c))
    End Function

    ''' <summary>
    ''' The json-schema of a statement's output (OpenApiGenerator), worked out as TypeScriptType is.
    ''' </summary>
    Friend Function JsonSchemaObject(stm As IJsonStatement, context As TranspileContext) As Text.Json.Nodes.JsonObject
        ' An endpoint without that statement (no response, no payload) has no schema for it.
        If stm Is Nothing Then Return Nothing
        Return PrepareEngineAndExecute(context, Function(c) stm.GetJsonSchemaObject(c))
    End Function

    ''' <summary>
    ''' Used for type and schema generation: it runs only the leading virtual statements and stops
    ''' at the first non-virtual one, so later statements are never executed here.
    ''' </summary>
    Private Function PrepareEngineAndExecute(Of T)(context As TranspileContext, actionToExecute As Func(Of TranspileContext, T)) As T
        For Each statement In Me.Statements.EmptyIfNull
            If TypeOf statement IsNot IVirtualStatement Then Exit For

            statement.ExecuteNonQuery(context)
        Next

        ' Generation can be called without an engine, so one is created to hold the parse
        ' variables.
        If context.EngineContext Is Nothing Then
            context.EngineContext = New EngineContext
        End If

        Dim engine = CType(context.EngineContext, EngineContext)
        Dim undefinedVariables = engine?.ParseOptions?.Variables?.ToList

        Try
            Dim defaultVariables = Me.Route.DefaultVariables

            ' Route defaults are added only when absent, so variables the caller already set win;
            ' payload defaults are then added through AddParseVariables.
            For Each variable In defaultVariables
                engine.AddParseVariableIfNotExists(variable)
            Next

            engine.AddParseVariables(Me.PayloadSchema.DefaultVariables(context))

            If Me.AuthorizationQuery IsNot Nothing Then
                Dim col = Me.AuthorizationQuery.GetColumnsInfos(context).ToList
            End If

            If Me.FoundQuery IsNot Nothing Then
                Dim col = Me.FoundQuery.GetColumnsInfos(context).ToList
            End If

            Return actionToExecute.Invoke(context)
        Finally
            ' Restores the snapshot taken above, whatever the action returned or threw.
            If engine?.ParseOptions IsNot Nothing Then
                engine.ParseOptions.Variables = undefinedVariables
            End If

        End Try

    End Function

    Public Function TypeScriptCode(engine As EngineContext) As String
        Dim context As New TranspileContext With {
             .EngineContext = engine,
             .Connection = engine.Connection
         }

        Return Me.TypeScriptCode(context)
    End Function

    Public Function TypeScriptCode(context As TranspileContext) As String
        ' Endpoints without a MethodName produce no client code.
        If Me.MethodName Is Nothing Then Return Nothing

        Dim builder As New System.Text.StringBuilder

        If Me.Summary IsNot Nothing Then
            builder.AppendLine($"/** {Summary.EnUnaLinea} **/")
        End If

        Dim autocreateParameters As New List(Of String)
        Dim path As New List(Of String)

        ' For example, "/users/{id:int}/orders" gives the parameter "id:string" and the segments
        ' users, ${id}, orders. The type after the colon is dropped, and the path is used in a
        ' template literal.
        For Each p In Me.Path.ToWebSlashes.TrimSlashes.SplitSlashes
            If p.StartsWith("{") Then
                Dim name As String = p.Slice(1, -1).Split(":").First
                autocreateParameters.Add($"{name}:string".NoTranslate)
                p = "${" & name & "}"
            End If

            path.Add(p)
        Next

        ' A payload becomes a trailing obj parameter typed from PayloadSchema.
        If Me.PayloadSchema IsNot Nothing Then
            Dim paylodType = Me.TypeScriptType(Me.PayloadSchema, context)
            autocreateParameters.Add($"obj:{paylodType.EnUnaLinea}".NoTranslate)
        End If

        builder.AppendLine($"{MethodName}({autocreateParameters.JoinComma}):Promise<{Me.TypeScriptType(context)}>{{".NoTranslate)

        ' HttpMethod.Post prints as "POST", so this gives "Post" and the call Web.Post.
        Dim webMethod = CapitalizeFirstLetter(Me.Method.ToString.ToLower)
        ' GET, or any method without a payload schema, sends no body; otherwise obj is passed as
        ' the second argument.
        If Me.Method = HttpMethod.Get Or Me.PayloadSchema Is Nothing Then
            builder.AppendLine($"return Web.{webMethod}(`{path.Join("/")}`)".NoTranslate.Tabulado)

        Else
            builder.AppendLine($"return Web.{webMethod}(`{path.Join("/")}`,obj)".NoTranslate.Tabulado)
        End If

        builder.AppendLine($"}}")

        Return builder.ToString
    End Function

    Friend ReadOnly Property ParametersCount As Integer
        Get
            ' With no route, the null count converts to 0.
            Return Parameters?.Count
        End Get
    End Property

    Public Function IsFound(engine As EngineContext) As Boolean
        Return Me.IsValid(Me.FoundQuery, engine)
    End Function

    Public Function IsForbidden(engine As EngineContext) As Boolean

        If Me.ActualAllowAnnonymousAccess Then Return False

        ' Forbidden when the service-level authorization query returns no rows; a service without
        ' that query never forbids.
        Return Not Me.IsValid(Me.ApiService?.AuthorizationQuery, engine)

    End Function

    Public Function IsAuthorized(engine As EngineContext) As Boolean
        Return Me.IsValid(Me.AuthorizationQuery, engine)
    End Function


    Private Function IsValid(query As IQueryStatement, engine As EngineContext) As Boolean

        ' A missing query counts as passing; otherwise at least one returned row is needed.
        If query Is Nothing Then Return True

        Return engine.Connection.ExecuteQuery(query, engine).DataRows.FirstOrDefault IsNot Nothing

    End Function

    ''' <summary>
    ''' Yields the paths to pre-cache, for endpoints that are cacheable or belong to a static API
    ''' and have a parsed route.
    ''' </summary>
    Public Iterator Function CacheableEndpoints(engine As EngineContext) As IEnumerable(Of String)

        If (Me.Cacheable Or (Me.ApiService?.IsStaticApi).ByDefaultFalse) AndAlso Me.Route IsNot Nothing Then

            Dim p = Me.Path

            If Me.ParametersQuery Is Nothing Then
                ' Without a parameters query the path itself is the only entry.
                Yield p
            Else

                ' The path becomes an interpolated string selected over the parameters query, so
                ' each distinct row gives one concrete path.
                Dim query = $"SELECT DISTINCT $'{RemoveDataTypeInStringInterpoled(Me.Path)}' {Me.ParametersQuery.RenreVo}".NoTranslate
                Dim dt = query.ExecuteQuery(engine)
                ' Single requires the query to return exactly one column, whose string value is
                ' each yielded path.
                Dim strColumn = dt.DataColumns.Single.ColumnName
                For Each r As DataRow In dt.DataRows
                    Dim v = r.GetItem(Of String)(strColumn)
                    Yield v
                Next
            End If

        End If

    End Function

End Class
