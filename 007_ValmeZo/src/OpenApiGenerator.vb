' Builds an OpenAPI 3.0.0 document as a JsonObject from an ApiService. It holds an info block from
' the service metadata, a paths block with one operation per endpoint and method, and an optional
' components block carrying the OpenID security scheme. Both public entry points funnel into the
' private GenerateOpenApiJson and differ only in which endpoints they pass. Each operation gets
' its path parameters, an optional JSON request body, default responses and, where authentication
' applies, a security requirement naming the scheme registered in components. Schemas are produced
' through a TranspileContext built from the engine's connection.
Imports System.Text.Json.Nodes
Imports Sydadex.Sql

Public NotInheritable Class OpenApiGenerator

    ''' <summary>
    ''' Shared key that links each operation's security entry to the scheme stored under
    ''' components/securitySchemes, so both places stay in step.
    ''' </summary>
    Public Const AuthorizationComponentName As String = "oauth2Scheme"

    Public Shared Function GenerateOpenApiJson(service As ApiService, engine As EngineContext) As JsonObject
        Return GenerateOpenApiJson(service, service.Endpoints, engine)
    End Function

    ''' <summary>
    ''' Generates the OpenApi JSON definition but only for those endpoints marked
    ''' as cacheable.
    ''' </summary>
    Public Shared Function GenerateOpenApiJsonCached(service As ApiService, engine As EngineContext) As JsonObject
        ' Only endpoints flagged Cacheable are kept; info and components are still built from the
        ' whole service.
        Dim endpoints = service.Endpoints.Where(Function(e) e.Cacheable).ToList
        Return GenerateOpenApiJson(service, endpoints, engine)
    End Function

    Private Shared Function GenerateOpenApiJson(service As ApiService, endpoints As IEnumerable(Of Endpoint), engine As EngineContext) As JsonObject
        Dim jobj As New JsonObject
        jobj("openapi") = "3.0.0"
        jobj("info") = InfoObject(service)
        jobj("paths") = PathsObject(endpoints, engine)

        Dim components = ComponentsObject(service)

        ' Components is left out entirely when the service has no authentication configuration or
        ' no OpenID configuration could be read for it.
        If components.Count > 0 Then
            jobj("components") = components
        End If

        Return jobj
    End Function

    Private Shared Function InfoObject(service As ApiService) As JsonObject
        Dim obj As New JsonObject From {
            {"title", service.Title}
            }
        obj.AddIfNotNull("summary", service.Summary)
        obj.AddIfNotNull("description", service.Description)
        obj("version") = service.Version
        Return obj
    End Function

    ''' <summary>
    ''' Computes the JSON object related to the available endpoints in the framework.
    ''' </summary>
    Private Shared Function PathsObject(endpoints As IEnumerable(Of Endpoint), engine As EngineContext) As JsonObject
        Dim jobj As New JsonObject
        For Each ep In endpoints
            ' Endpoints whose paths match once typed parameters are stripped share one path
            ' object, each adding its own lower-case method key, e.g. a GET and a POST on the same
            ' route give "get" and "post" under one entry.
            Dim remainingPath = ep.PathWithoutTypedParameters
            Dim epPath As JsonObject = Nothing

            If jobj.ContainsKey(remainingPath) Then
                epPath = CType(jobj(remainingPath), JsonObject)
            Else
                'First endpoint with that path: add a new empty object for it
                epPath = EndpointToPathObject(ep, engine)
                jobj(ep.PathWithoutTypedParameters) = epPath
            End If


            ' A later endpoint with the same path and method replaces the earlier operation.
            epPath(ep.Method.ToString.ToLowerInvariant) = EndpointOperation(ep, engine)
        Next
        Return jobj
    End Function

    Private Shared Function EndpointToPathObject(endpoint As Endpoint, engine As EngineContext) As JsonObject
        ' Returns a new empty object whatever the arguments; the methods are filled in by
        ' PathsObject.
        Return New JsonObject()
    End Function

    Private Shared Function EndpointOperation(endpoint As Endpoint, engine As EngineContext) As JsonObject
        Dim context As New TranspileContext With
            {.EngineContext = engine, .Connection = engine.Connection}
        Dim jobj As New JsonObject
        jobj.AddIfNotNull("summary", endpoint.Summary)
        jobj.AddIfNotNull("description", endpoint.Description)
        ' The category, when present, becomes the operation's only tag.
        If Not endpoint.Category.IsNullOrEmpty Then
            jobj("tags") = New JsonArray(endpoint.Category)
        End If

        Dim pars As New JsonArray
        For Each param In endpoint.Parameters.EmptyIfNull
            pars.Add(ParameterToObject(param))
        Next
        ' The parameters key is omitted when the endpoint has no parameters.
        If Not pars.IsNullOrEmpty Then
            jobj("parameters") = pars
        End If

        If endpoint.PayloadSchema IsNot Nothing Then
            Dim requestBody As New JsonObject()
            requestBody("content") = ContentObject(endpoint, endpoint.PayloadSchema, context)
            ' Every request body is marked required.
            requestBody("required") = True '<-- this could be configurable per endpoint
            jobj("requestBody") = requestBody
        End If

        jobj("responses") = DefaultResponsesObject(endpoint, engine)

        'Security
        If Not endpoint.ActualAllowAnnonymousAccess AndAlso endpoint.ApiService?.AuthenticationConfiguration IsNot Nothing Then

            jobj("security") = New JsonArray(
                         New JsonObject From {
                            {OpenApiGenerator.AuthorizationComponentName, New JsonArray("openid")}
                             }
                    )

        End If

        Return jobj
    End Function

    Private Shared Function ParameterToObject(param As EndpointRoute.Parameter) As JsonObject
        ' Every parameter is described as a required path parameter that cannot be empty, with a
        ' schema taken from its data type.
        Dim jobj As New JsonObject From {
            {"name", param.Key},
            {"in", "path"},
            {"required", True}, 'Always required currently
            {"allowEmptyValue", False}, 'No empty values or defaults
            {"schema", param.DataType.ToJsonSchemaObject()}
            }
        Return jobj
    End Function

    Private Shared Function DefaultResponsesObject(endpoint As Endpoint, engine As EngineContext) As JsonObject
        Dim context As New TranspileContext With
            {.EngineContext = engine, .Connection = engine.Connection}
        Dim jobj As New JsonObject
        Dim ok As New JsonObject
        ok("description") = "Valid response"
        ' The 200 response schema comes from the endpoint's Response statement, and "default"
        ' covers every other status with a generic description.
        ok("content") = ContentObject(endpoint, endpoint.Response, context)

        jobj("200") = ok
        jobj("default") = New JsonObject From {
            {"description", "Unexpected error"}
            }
        Return jobj
    End Function

    Private Shared Function ContentObject(endpoint As Endpoint, collection As IJsonStatement, context As TranspileContext) As JsonObject
        ' Both request and response bodies are declared only as application/json, with the schema
        ' produced by the endpoint for the given statement.
        Return New JsonObject From {
            {"application/json", New JsonObject From {
                {"schema", endpoint.JsonSchemaObject(collection, context)}
                }}
            }
    End Function


    Private Shared Function ComponentsObject(service As ApiService) As JsonObject
        Dim components As New JsonObject()


        If service.AuthenticationConfiguration IsNot Nothing Then
            Dim oauthConfig = service.AuthenticationConfiguration

            ' The OpenID configuration is read from the issuer URL, and the security scheme is
            ' published only if that read returns an object.
            Dim oidc = OpenIdConfiguration.Read(oauthConfig?.IssuerUrl)

            If oidc IsNot Nothing Then
                components("securitySchemes") = New JsonObject From {
                {AuthorizationComponentName, oidc.DefaultAuthenticationScheme}
                 }
            End If

        End If

        Return components
    End Function

End Class
