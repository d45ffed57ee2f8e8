' Extension methods on catalog interfaces that choose the selected display language, resolve the
' data source, run and verify queries, find tables, routines and business items, and keep markdown
' documentation files in step with disk. Query execution passes from the string or statement
' overloads of ExecuteQuery into a QueryExecutionAction. That action is either sent to the server
' endpoints or bound to the active data source once the authentication checks pass. Two
' module-level dictionaries hold shared state: the selected language keyed by catalog Guid, and
' the cached documentation file list keyed by catalog instance. The documentation cache fills on
' first access and is dropped by ClearDocumentationFiles, which forces a rescan on the next call.
Option Explicit On
Option Infer On

Imports ValmeZo.Language
Imports Sydadex.Sql
Imports System.Diagnostics.CodeAnalysis
Imports System.Linq.Expressions
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Data
Imports System.IO

Public Module ExtensionesDeCatalogos

#Region "UserBusinessItemsFolder"
    Public Const GuidUserBusinessItemsFolder As String = "UserBusinessItemsFolder"

#End Region

#Region "Explorer"
    'Contexto de ejecución, usado por los Transpile
    <Extension> _
    Public Function EngineContext(cat As ICommonCatalog) As EngineContext
        If cat Is Nothing Then Return EngineContext.Default()
        ' The context holds only this catalog and its user's default parse options, so cat.User
        ' must not be Nothing here.
        Return New EngineContext With {.Catalogs = {cat}, .ParseOptions = cat.User.DefaultParseOptions}
    End Function

    ''' <summary>
    ''' Holds the selected language per catalog Guid for every catalog in the process. A catalog
    ''' with no entry falls back to its default language.
    ''' </summary>
    Private ReadOnly CatalogsSelectedLanguage As New Dictionary(Of String, Languages)

    <Extension> _
    Public Function GetSelectedLanguage(cat As ICommonCatalog) As Languages
        ' The Guid is tested for Nothing first because Dictionary.ContainsKey throws on a Nothing
        ' key.
        If cat.Guid IsNot Nothing AndAlso CatalogsSelectedLanguage.ContainsKey(cat.Guid) Then
            Return CatalogsSelectedLanguage(cat.Guid)
        End If
        Return cat.DefaultLanguage
    End Function

    <Extension> _
    Public Function SelectedLanguageIsDefault(cat As ICommonCatalog) As Boolean
        ' Also true when no language was ever selected, because GetSelectedLanguage then returns
        ' the default.
        Return cat.GetSelectedLanguage() = cat.DefaultLanguage
    End Function

    ''' <summary>
    ''' Raised only from SetSelectedLanguage, and only when the language really changes.
    ''' </summary>
    Public Event CatalogSelectedLanguageChanged(cat As ICommonCatalog, newSelectedLanguage As Languages)

    <Extension> _
    Public Sub SetSelectedLanguage(cat As ICommonCatalog, lang As Languages)
        ' Returns early when nothing changes. For example, setting the default language on a
        ' catalog with no entry stores nothing and raises no event.
        If lang = cat.GetSelectedLanguage() Then Exit Sub
        SetSelectedCatalogLanguage(cat.Guid, lang)

        RaiseEvent CatalogSelectedLanguageChanged(cat, lang)
    End Sub

    ''' <summary>
    ''' Overwrites the entry directly, with no comparison and no CatalogSelectedLanguageChanged
    ''' event.
    ''' </summary>
    Friend Sub SetSelectedCatalogLanguage(catGuid As String, lang As Languages)
        CatalogsSelectedLanguage(catGuid) = lang
    End Sub

    <Extension> _
    Public Function TodosLosIdiomasDelCatalogo(cat As ICommonCatalog) As IEnumerable(Of Languages)
        Dim defaultLanguage = cat.DefaultLanguage
        ' The default language comes first, then the secondary ones. Except also drops duplicates
        ' and SystemLanguage (the unset value); for example, default Spanish with secondary {English, Spanish} gives
        ' {Spanish, English}.
        Return {defaultLanguage}.Concat(cat.SecondaryLanguages.EmptyIfNull).Except({Languages.SystemLanguage})
    End Function

    <Extension> _
    Public Function ObjetosQueUsanElParametro(cat As ICommonCatalog, param As Parameter) As IEnumerable(Of ICommonBusinessItem)
        Return cat.ObjetosQueUsanElParametro(param.Key)
    End Function

    <Extension> _
    Public Function ObjetosQueUsanElParametro(cat As ICommonCatalog, param As String) As IEnumerable(Of ICommonBusinessItem)
        ' Both the parameter and each variable are upper-cased with the invariant culture, so the
        ' match ignores case: "Fecha" matches "FECHA" or "fecha".
        Dim p = param.ToUpperInvariant()
        ' Items without a Definition are dropped before SqlVariables is read. The DirectCast
        ' throws if an item is not an ICommonBusinessItem. ToList runs the filter once, at call
        ' time.
        Return cat.AllItems.
               Select(Function(obj) DirectCast(obj, ICommonBusinessItem)).
               Where(Function(obj) obj.Definition IsNot Nothing).
               Select(Function(obj) New With {obj, .vars = obj.SqlVariables.Select(Function(v) v.ToUpperInvariant)}).
               Where(Function(a) a.vars IsNot Nothing AndAlso a.vars.Contains(p)).
               Select(Function(a) a.obj).
               ToList()
    End Function

#End Region

    'Obtiene el datasource efectivo para un catálogo
    <Extension()> _
    Public Function DataSourceEfectivo(cat As ICommonCatalog) As IDataSource
        ' ActiveDataSource picks the default or custom connection, then that source is asked for
        ' its ActualDatasource.
        Dim ds = cat.ActiveDataSource()
        If ds Is Nothing Then Return Nothing
        Return ds.ActualDatasource()
    End Function

    <Extension()> _
    Public Function TranspileSelect(renreVo As String, context As TranspileContext) As String
        ' Single throws unless transpiling yields exactly one statement.
        Return renreVo.Transpile(context).Single()
    End Function

    ''' <summary>
    ''' EXPERIMENTAL
    ''' Indica si el catálogo permite conexiones anónimas a través del protocolo Sydadex
    ''' </summary>
    <Extension()> _
    Public Function AllowLocalAnonymousConnections(catalog As ICommonCatalog) As Boolean
        ' Only the None mode counts as allowing anonymous connections. Every other mode disallows
        ' them.
        Return catalog.LocalAuthenticationMode = SydadexAuthenticationMode.None
    End Function

    <Extension()> _
    Friend Function ExecuteQuery(catalog As ICommonCatalog, action As QueryExecutionAction, engine As EngineContext) As DataTable
        ' The data source is resolved here but checked only after the empty-query and endpoint
        ' branches, so endpoint catalogs need no local source.
        Dim ds = catalog.DataSourceEfectivo

        If action.RenreVo.IsNullOrEmpty() Then
            ' Cancel marks the action as cancelled and returns the exception that is thrown.
            Throw action.Cancel(New NotImplementedException(Literals.TheQueryIsEmpty))
        End If

        ' The endpoint path returns before the local authentication and authorization checks
        ' below.
        If catalog.UsesServerEndPoints() Then
            action.MustUserseServerEndpoint = True
            Return action.ExecuteQuery(engine)
        End If

        If ds Is Nothing Then Throw action.Cancel(New NotImplementedException(Literals.DataSourceIsNotInformed))

        ' An anonymous engine is rejected unless the mode is None. The exception is built for the
        ' specific mode.
        If catalog.AllowLocalAnonymousConnections = False AndAlso engine.IsAnnonymous Then
            Throw action.Cancel(AnonymousConnectionsNotAllowedException.CreateSpecific(catalog.LocalAuthenticationMode))
        End If

        ' A non-anonymous engine still needs the catalog's user to be authorized. With mode None
        ' both checks are skipped.
        If catalog.AllowLocalAnonymousConnections = False AndAlso catalog.IsAuthorized = False Then
            Throw action.Cancel(New CatalogNotAuthorizedException())
        End If

        ' The connection is assigned only after every check has passed.
        action.Connection = ds
        Return action.ExecuteQuery(engine)
    End Function

    <Extension()> _
    Public Function IsAuthorized(catalog As ICommonCatalog, user As AuthenticatedUser) As Boolean
        ' A Nothing user is replaced through AnonymousIfNull before authorization is asked.
        Return user.AnonymousIfNull.IsAuthorized(catalog)
    End Function

    <Extension()> _
    Public Function IsAuthorized(catalog As ICommonCatalog) As Boolean
        Return catalog.IsAuthorized(catalog.User)
    End Function

    <Extension()> _
    Public Function ExecuteNonQuery(catalog As ICommonCatalog, renreVo As String) As Integer
        Dim context = catalog.EngineContext()
        ' Uses the catalog's own engine context and returns the Value of the result, the affected
        ' row count.
        Return renreVo.ExecuteNonQuery(context).Value
    End Function

    <Extension()> _
    Public Function ExecuteQuery(catalog As ICommonCatalog, renreVo As String) As DataTable
        ' Parses the text into a statement and lets the overload below build the default engine
        ' context.
        Dim stm As IQueryStatement = renreVo.ToQueryStatement()
        Return catalog.ExecuteQuery(stm)
    End Function

    <Extension()> _
    Public Function ExecuteQuery(catalog As ICommonCatalog, stm As IQueryStatement, Optional engine As EngineContext = Nothing) As DataTable
        ' When no context is supplied, it is built from the catalog, which gives the same result
        ' as the string overload.
        If engine Is Nothing Then engine = catalog.EngineContext()
        Dim action = New QueryExecutionAction(catalog, stm)
        Return catalog.ExecuteQuery(action, engine)
    End Function

    <Extension()> _
    Public Function HasServerEndpoints(cat As ICommonCatalog) As Boolean
        ' True only when cat is not Nothing and its ServerEndpoints is set. The null-conditional
        ' turns a Nothing catalog into Nothing.
        Return If(cat?.ServerEndpoints, Nothing) IsNot Nothing
    End Function

    <Extension()> _
    Public Function UsesServerEndPoints(cat As ICommonCatalog) As Boolean
        ' Endpoints are used only when they exist, the mode is Default and no DataSource is set.
        ' For example, a catalog with endpoints and a DataSource connects locally.
        Return cat.HasServerEndpoints AndAlso cat.ConnectionMode = ConnectionMode.Default AndAlso cat.DataSource Is Nothing
    End Function

    <Extension()> _
    Public Function GetSqlUrl(catalog As ICommonCatalog, renreVo As String) As Uri
        If catalog Is Nothing Then Return Nothing
        If catalog.UsesServerEndPoints = False Then Return Nothing
        ' SqlUrl is a format string whose {0} receives the query with its whitespace trimmed and
        ' then zipped.
        Dim url = String.Format(catalog.ServerEndpoints.SqlUrl, renreVo.TrimAllWhitespace.Zip)
        Return url.ToUri
    End Function

    <Extension()> _
    Public Function GetDataUrl(catalog As ICommonCatalog, renreVo As String, schemaMode As SchemaMode) As Uri
        Dim url As String
        Dim endpoints = catalog.ServerEndpoints
        ' Both selects DataUrl, OnlyData selects DataWithoutSchematUrl, and any other mode selects
        ' SchemaUrl. The catalog must have ServerEndpoints, because its members are read without a
        ' check.
        If schemaMode = SchemaMode.Both Then
            url = endpoints.DataUrl
        ElseIf schemaMode = SchemaMode.OnlyData Then
            url = endpoints.DataWithoutSchematUrl
        Else
            url = endpoints.SchemaUrl
        End If
        Dim urlCompleta = String.Format(url, renreVo.Zip)
        Return urlCompleta.ToUri
    End Function

    <Extension()> _
    Public Function GetEmptyTable(catalog As ICommonCatalog, renreVo As String) As DataTable
        Dim ds = catalog.ActiveDataSource()

        ' Endpoint catalogs get an empty table by downloading only the schema for the query.
        If catalog.UsesServerEndPoints Then
            Dim esquemaEndPoint = catalog.GetDataUrl(renreVo, SchemaMode.OnlySchema)
            Return esquemaEndPoint.DownloadDataTable
        End If

        ' With no endpoints and no active data source there is nothing to build the table from.
        If ds Is Nothing Then Throw New NotImplementedException()

        Return ds.GetEmptyTable(renreVo, catalog.EngineContext)
    End Function

    <Extension()> _
    Public Function ActiveDataSource(cat As ICommonCatalog) As IDataSource
        If cat Is Nothing Then Return Nothing
        ' CustomConnection is used only when the mode is not Default and it is set. Otherwise
        ' DataSource is returned, even when it is Nothing.
        If cat.ConnectionMode = ConnectionMode.Default OrElse cat.CustomConnection Is Nothing Then Return cat.DataSource
        Return cat.CustomConnection
    End Function

    <Extension> _
    Public Function SelectStmFor(cat As ICommonCatalog, sql As String) As ISydadexConsulta
        ' Wraps the expression in a SELECT iif(...) against the catalog's database, with the name
        ' passed through EncorchetaSiToca, and parses it as a single select.
        Dim selectStm = $"SELECT iif({sql}) FROM DATABASE {cat.Name.EncorchetaSiToca()}"
        Return cat.ParseSingleSelect(selectStm)
    End Function

    <Extension> _
    Public Function VerificarSql(cat As ICommonCatalog, expr As IExpression) As Boolean
        ' A Nothing expression counts as valid.
        If expr Is Nothing Then Return True
        Return cat.VerifySql(expr.RenreVo()).Style = MessageStyle.Info
    End Function

    <Extension> _
    Public Function VerifySql(cat As ICommonCatalog, sql As String) As ExecutionResult

        ' Blank SQL skips verification and yields an Info result with an empty message. Any parse
        ' or transpile exception becomes an Error result carrying its message.
        If String.IsNullOrWhiteSpace(sql) = False Then
            Try
                Dim selectStm = cat.SelectStmFor(sql)
                cat.TranspileSingle(selectStm.RenreVo())
            Catch ex As Exception
                Return New ExecutionResult(ex.Message, MessageStyle.Error)
            End Try
        End If

        Return New ExecutionResult(String.Empty, MessageStyle.Info)
    End Function

    <Extension> _
    Public Function VerifyObjectNameAndSql(cat As ICommonCatalog, biName As String, sql As String) As ExecutionResult
        Dim result As ExecutionResult = Nothing

        ' Both biName and sql must be non-Nothing, because Trim is called on them before any
        ' check.
        If String.IsNullOrWhiteSpace(biName.Trim()) Then
            Return New ExecutionResult(Literals.BusinessItemEmptyNameMessage, MessageStyle.Error)
        End If

        'Verificar que no esté vacio
        If String.IsNullOrEmpty(sql.Trim) Then
            Return New ExecutionResult(Literals.BusinessItemEmptyDefinitionMessage, MessageStyle.Error)
        End If

        'Verifcar longitud
        If sql.Length > 1000 Then
            ' The limit counts the untrimmed text, so leading and trailing spaces count: 1001
            ' characters fails.
            Return New ExecutionResult(Literals.BusinessItemDefinitionTooLongMessage, MessageStyle.Error)
        End If

        'Verificación del query
        result = VerifySql(cat, sql)

        ' A failure is returned unchanged so the caller sees the parser's message. Success is
        ' replaced by the CorrectElement message.
        If result.Style <> MessageStyle.Info Then Return result

        Return New ExecutionResult(Literals.CorrectElement, MessageStyle.Info)
    End Function

    <Extension()> _
    Public Function CentralTablesWithPathTo(cat As ICommonCatalog, tableToFind As ITable) As IEnumerable(Of ITable)
        Return cat.CentralTables.
                Where(
                    Function(t)
                        ' A central table qualifies when it is the target itself or has at least
                        ' one join path to it. FirstOrDefault stops after the first path. The
                        ' Where is evaluated lazily by the caller.
                        Return t Is tableToFind OrElse t.JoinsWithPathTo(tableToFind).FirstOrDefault IsNot Nothing
                    End Function
                )
    End Function

    <Extension()> _
    Public Sub OpenCatalogDocumentation(cat As ICommonCatalog)
        ' A documentation URL takes priority. A file is generated only when there is none, and
        ' nothing opens if generation gives Nothing.
        If cat.DocumentationUrl IsNot Nothing Then
            cat.DocumentationUrl.Start
            Exit Sub
        End If

        Dim file = cat.GenerateDocumentationFile
        If file IsNot Nothing Then file.Start()
    End Sub


    <Extension>
    Public Sub DiscardNotUsedTranslations(cat As ICommonCatalog)
        ' Items are processed in parallel. Each item's translations are copied with ToList so that
        ' removing entries does not disturb the loop.
        Parallel.ForEach(cat.AllItems,
                         Sub(bi As ICommonBusinessItem)
                             For Each translation In bi.Translations.EmptyIfNull.ToList

                                 ' A default-language translation becomes the item's Name and is
                                 ' dropped, and languages outside the secondary list are dropped.
                                 ' For example, with default Spanish and secondary {English}:
                                 ' Spanish renames, French is removed, English stays.
                                 If translation.Language = cat.DefaultLanguage Then
                                     bi.Name = translation.Translate
                                     bi.Translations?.Remove(translation)

                                 ElseIf Not cat.SecondaryLanguages.EmptyIfNull.Contains(translation.Language) Then
                                     bi.Translations?.Remove(translation)

                                 End If
                             Next
                         End Sub)
    End Sub

    <Extension()> _
    Public Function GetBusinessItemByName(cat As ICommonCatalog, name As String) As ICommonBusinessItem
        ' Names are compared with =, so the match is exact. With duplicate names the first item
        ' wins.
        Return cat.AllBusinessItems.Where(Function(b) b.Name = name).FirstOrDefault()
    End Function


    <Extension()> _
    Public Function GetDirectoryByName(cat As ICommonCatalog, name As String) As ICommonBusinessItem
        ' SingleOrDefault throws when two folders share the name. The lambda's parameter type
        ' casts every item to CommonBusinessItem.
        Return cat.AllItems.SingleOrDefault(Function(b As CommonBusinessItem) b.EsCarpeta() AndAlso b.Name = name)
    End Function

    <Extension()> _
    Public Function IsDocumentationConfigured(cat As ICommonCatalog) As Boolean
        Return cat.DocumentationLocation IsNot Nothing
    End Function

    ''' <summary>
    ''' Caches the documentation files per catalog instance. The lists are filled on demand by
    ''' DocumentationFiles.
    ''' </summary>
    Private ReadOnly CatalogDocumentationFiles As New Dictionary(Of ICommonCatalog, List(Of FileLocation))

    <Extension>
    Private Function DocumentationFiles(cat As ICommonCatalog) As List(Of FileLocation)
        ' The cached list itself is returned, so the Add and Remove calls in the other methods
        ' update the cache directly.
        If CatalogDocumentationFiles.ContainsKey(cat) Then Return CatalogDocumentationFiles(cat)

        If cat.IsDocumentationConfigured = False Then
            ' This empty list is not stored in the cache, so anything added to it is not kept.
            Return New List(Of FileLocation)
        End If

        Try
            ' Items are listed once so the guid test does not enumerate the catalog again for
            ' every file.
            Dim allGuids = cat.AllItems.ToList
            ' Keeps only top-directory .md files whose embedded guid is the catalog's own Guid or
            ' the Guid of one of its items.
            Dim filesWithGuid = cat.DocumentationLocation.GetFilesTopDirectory(FileExtensions.md).
                Select(Function(file) New With {file, .guid = file.GuidOfDocumentationItem}).
                Where(Function(a) a.guid = cat.Guid OrElse allGuids.Any(Function(item) item.Guid = a.guid)).
                Select(Function(a) a.file).
                ToList()

            CatalogDocumentationFiles.Add(cat, filesWithGuid)

            Return filesWithGuid

        Catch ex As Exception
            ' The error goes through ExcepcionSilenciosa. Nothing is cached, so the next call
            ' scans the folder again.
            ex.ExcepcionSilenciosa
            Return New List(Of FileLocation)
        End Try
    End Function

    <Extension>
    Public Function DocumentationFileOf(cat As ICommonCatalog, doc As IDocumentableTreeItem) As FileLocation
        ' The cached file comes first. Failing that, and if documentation is configured, the
        ' expected path built from DocumentationFileName is returned, even when no file exists
        ' there yet.
        Dim file = cat.LoadedDocumentationFileOf(doc)
        If file IsNot Nothing Then Return file
        If cat.IsDocumentationConfigured Then Return cat.ActualDocumentationFileOf(doc)
        Return Nothing
    End Function

    <Extension>
    Private Function LoadedDocumentationFileOf(cat As ICommonCatalog, doc As IDocumentableTreeItem) As FileLocation
        ' Matches on the guid embedded in the file, not on the file name.
        Return cat.DocumentationFiles.FirstOrDefault(Function(file) file.GuidOfDocumentationItem = doc.Guid)
    End Function

    <Extension>
    Private Function ActualDocumentationFileOf(cat As ICommonCatalog, doc As IDocumentableTreeItem) As FileLocation
        Return cat.DocumentationLocation.Combine(doc.DocumentationFileName, FileExtensions.md)
    End Function

    <Extension>
    Public Function HasDocumentationFile(cat As ICommonCatalog, doc As IDocumentableTreeItem) As Boolean
        ' Looks only at the cache, not the disk. HasDocumentationFileNow checks the disk.
        Return cat.LoadedDocumentationFileOf(doc) IsNot Nothing
    End Function

    <Extension>
    Public Function HasDocumentationFileNow(cat As ICommonCatalog, doc As IDocumentableTreeItem) As Boolean
        Dim file = cat.DocumentationFileOf(doc)
        Dim fileExists = file IsNot Nothing AndAlso file.Exists
        Dim loadedFile = cat.LoadedDocumentationFileOf(doc)

        ' Brings the cache in line with the disk: adds a file that exists but is not cached, and
        ' drops a cached file that no longer exists.
        If fileExists AndAlso loadedFile Is Nothing Then
            cat.DocumentationFiles.Add(file)
        ElseIf fileExists = False AndAlso loadedFile IsNot Nothing Then
            cat.DocumentationFiles.Remove(loadedFile)
        End If

        Return fileExists
    End Function

    <Extension>
    Public Sub WriteDocumentationFor(cat As ICommonCatalog, doc As IDocumentableTreeItem, documentation As String)
        Dim docFile = cat.DocumentationFileOf(doc)
        ' Nothing is written when documentation is not configured and no cached file exists.
        If docFile Is Nothing Then Exit Sub

        Dim actualDocFile = cat.ActualDocumentationFileOf(doc)

        ' Blank text, including Nothing or whitespace only, deletes both the cached file and the
        ' expected file, then walks up the parent chain.
        If documentation.EmptyIfNull.TrimAllWhitespace.IsNullOrEmpty Then
            cat.DeleteDocumentationFile(docFile)

            cat.DeleteDocumentationFile(actualDocFile)
            cat.DeleteParentDocumentationIfNeeded(doc)

            Exit Sub
        End If

        Call actualDocFile.WriteText(documentation)

        ' When the cached file sat at a different path than the expected one, it is deleted so
        ' each item keeps a single file.
        If actualDocFile.IsSameLocation(docFile) = False Then
            cat.DeleteDocumentationFile(docFile)
        End If

        If cat.DocumentationFiles.Contains(actualDocFile) = False Then
            cat.DocumentationFiles.Add(actualDocFile)
        End If
    End Sub

    <Extension>
    Public Function ReadDocumentationOf(cat As ICommonCatalog, doc As IDocumentableTreeItem) As String
        Dim file = cat.DocumentationFileOf(doc)
        ' TryReadAllText reads the file's contents. Nothing is returned when no documentation file
        ' is resolved.
        If file IsNot Nothing Then Return file.TryReadAllText()
        Return Nothing
    End Function

    <Extension>
    Private Sub DeleteDocumentationFile(cat As ICommonCatalog, file As FileLocation)
        file.TryDelete()

        ' The file is deleted from disk first, then removed from the cache if present.
        If cat.DocumentationFiles.Contains(file) Then cat.DocumentationFiles.Remove(file)
    End Sub

    <Extension>
    Private Sub DeleteParentDocumentationIfNeeded(cat As ICommonCatalog, doc As IDocumentableTreeItem)
        ' Stops at the top of the parent chain. For item D with parent P and root R: D's files are
        ' removed, then P's, and R's are kept because R has no parent.
        Dim parent = doc?.DocumentationParent
        If parent Is Nothing Then Exit Sub

        Dim loadedDocFile = cat.LoadedDocumentationFileOf(doc)
        Dim actualDocFile = cat.ActualDocumentationFileOf(doc)

        If loadedDocFile IsNot Nothing Then
            cat.DeleteDocumentationFile(loadedDocFile)
        End If

        If actualDocFile IsNot Nothing Then
            cat.DeleteDocumentationFile(actualDocFile)
        End If

        cat.DeleteParentDocumentationIfNeeded(parent)
    End Sub

    <Extension>
    Public Function HasDocumentationFile(cat As ICommonCatalog) As Boolean
        ' The catalog is treated as its own documentable item. The DirectCast throws if it does
        ' not implement IDocumentableTreeItem.
        Return cat.HasDocumentationFile(DirectCast(cat, IDocumentableTreeItem))
    End Function

    <Extension>
    Public Function ExistsDocumentation(cat As ICommonCatalog) As Boolean
        ' True when there is a URL or a cached file. The disk is not checked.
        Return cat.DocumentationUrl IsNot Nothing OrElse cat.HasDocumentationFile
    End Function

    <Extension>
    Public Sub ClearDocumentationFiles(cat As ICommonCatalog)
        ' Dropping the entry makes the next DocumentationFiles call rescan the folder.
        If CatalogDocumentationFiles.ContainsKey(cat) Then CatalogDocumentationFiles.Remove(cat)
    End Sub

#Region "Metodos para encontrar objetos"
    <Extension> _
    Public Function FindTable(cat As ICommonCatalog, tableName As String, tableAlias As String) As ITable
        Return cat.Tables.FirstOrDefault(
            Function(table)
                ' A table with no TableName never matches. The name and alias are both compared
                ' through EsEquivalente.
                Return If(table.TableName?.EsEquivalente(tableName), False) AndAlso
                       table.TableAlias.EsEquivalente(tableAlias)
            End Function
        )
    End Function

    <Extension> _
    Public Function FindAllTablesByName(cat As ICommonCatalog, tableName As String) As IEnumerable(Of ITable)
        Return cat.Tables.Where(
            Function(table)
                Return If(table.TableName?.EsEquivalente(tableName), False)
            End Function
        )
    End Function

    <Extension> _
    Public Function FindTableByAlias(cat As ICatalog, aliasName As String) As ITable
        ' A Nothing catalog or table list gives Nothing instead of throwing.
        Return (cat?.Tables).EmptyIfNull.Where(Function(t) t.TableAlias.EsEquivalente(aliasName)).FirstOrDefault
    End Function

    <Extension> _
    Public Function FindRoutine(cat As ICommonCatalog, name As String) As Routine
        ' Exact name comparison. The first routine with the name wins.
        Return cat.Routines.EmptyIfNull.FirstOrDefault(Function(r) r.Name = name)
    End Function

    <Extension> _
    Public Function GetFilteringExpressions(cat As ICommonCatalog, obj As Object) As IEnumerable(Of IExpression)
        ' Each public property of obj's runtime type is asked for a filtering expression, and
        ' Nothing results are skipped.
        Return obj.
                GetType().GetProperties().
                Select(Function(prop)
                           Return prop.GetFilteringExpression(obj, cat)
                       End Function).
                SkipNulls
    End Function

#End Region

    <Extension> _
    Public Function JoinsTo(cat As ICatalog, t As ITable) As IEnumerable(Of IJoin)
        ' Returns joins whose second table is this exact instance, compared by reference.
        Return cat.Joins.EmptyIfNull.Where(Function(j) j.Table2() Is t)
    End Function

    <Extension>
    Public Function Transpile(cat As ICommonCatalog, renreVo As String) As IEnumerable(Of String)
        ' The dialect comes from the active data source, with the catalog's own engine context.
        Return renreVo.Transpile(cat.CurrentDialect(), cat.EngineContext())
    End Function

    <Extension>
    Public Function TranspileSingle(cat As ICommonCatalog, renreVo As String) As String
        ' Throws unless the text transpiles to exactly one statement.
        Return cat.Transpile(renreVo).Single()
    End Function

    <Extension>
    Public Sub RemoveUnauthorizedBusinessItems(cat As ICommonCatalog)
        ' With mode None every item is kept and nothing is filtered.
        If cat.LocalAuthenticationMode = SydadexAuthenticationMode.None Then
            Return
        End If

        Dim user = cat.User

        ' Filters each container's children first, then the catalog's top-level items, all for the
        ' catalog's user.
        For Each containerItem As IBusinessItem In cat.AllItems
            containerItem.Items = containerItem.Items.AuthorizedBusinessItems(user)
        Next

        cat.Items = cat.Items.AuthorizedBusinessItems(user)
    End Sub

    <Extension>
    Public Function GetBusinessItemOrFolderByGuid(cat As ICommonCatalog, guid As String) As ICommonBusinessItem
        Return cat.AllItems.FirstOrDefault(Function(x) x.Guid = guid)
    End Function

    <Extension>
    Public Function DefaultView(cat As ICommonCatalog) As ICatalogView
        ' Builds a new view on every call.
        Return New CustomCatalogView(cat)
    End Function

    <Extension> _
    Public Function CurrentDialect(cat As ICommonCatalog) As SqlDialect
        ' Falls back to MicrosoftSql when the catalog, its active data source or that source's
        ' dialect is Nothing.
        Return (cat?.ActiveDataSource?.Dialect).IfIsNull(SqlDialect.MicrosoftSql).Value
    End Function

    <Extension> _
    Public Function ToJsonForAI(cat As IAICatalog) As String
        ' The exporter's ToString produces the JSON text.
        Return New CatalogForAIExporter(cat).ToString
    End Function

End Module
