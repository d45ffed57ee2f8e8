' Extension methods on ICommonCatalog that keep per-catalog state in two module-level dictionaries
' and send SQL through them. One dictionary holds a selected language keyed by catalog Guid; the
' other holds an alternative data source keyed by catalog instance. ExecuteSelect and GetSchema
' look up the data source and dispatch on its type: a DatasourceSydadexServer gets the query text,
' while other sources get text parsed locally with an @USER variable taken from the current web
' request. The verification helpers wrap an expression in a full SELECT, parse it, and turn any
' exception into an ExecutionResult error.
Imports ValmeZo
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

#Region "Catalogs"

Namespace Global.Sydadex.Sql
Public Module ExtensionesDeCatalogos

    ''' <summary>
    ''' Keyed by catalog Guid, so catalogs sharing a Guid share a selection. Nothing in this module
    ''' removes entries.
    ''' </summary>
    Private ReadOnly CatalogsSelectedLanguage As New Dictionary(Of String, Languages)

    <Extension>
    Public Function GetSelectedLanguage(cat As ICommonCatalog) As Languages
        ' The Guid is tested for Nothing first because Dictionary.ContainsKey throws on a null
        ' key. Catalogs without a Guid always report DefaultLanguage.
        If cat.Guid IsNot Nothing AndAlso CatalogsSelectedLanguage.ContainsKey(cat.Guid) Then
            GetSelectedLanguage = CatalogsSelectedLanguage(cat.Guid)
        Else
            GetSelectedLanguage = cat.DefaultLanguage
        End If
    End Function

    ''' <summary>
    ''' Raised only by SetSelectedLanguage, and only after the stored value has changed.
    ''' </summary>
    Public Event CatalogSelectedLanguageChanged(cat As ICommonCatalog, newSelectedLanguage As Languages)

    <Extension>
    Public Sub SetSelectedLanguage(cat As ICommonCatalog, lang As Languages)
        ' Compares against the effective language, stored or default. Setting a fresh catalog to
        ' its DefaultLanguage therefore stores nothing and raises no event.
        If lang <> cat.GetSelectedLanguage Then SetSelectedCatalogLanguage(cat.Guid, lang) : RaiseEvent CatalogSelectedLanguageChanged(cat, lang)
    End Sub

    ''' <summary>
    ''' Overwrites or adds the entry directly and raises no event, so callers inside the assembly
    ''' can change the selection silently.
    ''' </summary>
    Friend Sub SetSelectedCatalogLanguage(catGuid As String, lang As Languages)
        CatalogsSelectedLanguage(catGuid) = lang
    End Sub

    <Extension>
    Public Function TodosLosIdiomasDelCatalogo(cat As ICommonCatalog) As IEnumerable(Of Languages)
        ' Except has set semantics, so duplicates collapse and SystemLanguage is dropped. For
        ' example, default Spanish with secondaries {English, SystemLanguage, Spanish} yields
        ' Spanish, English.
        Return {cat.DefaultLanguage}.Concat(cat.SecondaryLanguages.EmptyIfNull).Except({Languages.SystemLanguage})
    End Function

    ''' <summary>
    ''' Matched against the Guid of top-level catalog items in HasUserBusinessItems.
    ''' </summary>
    Public Const GuidUserBusinessItemsFolder As String = "UserBusinessItemsFolder"

    ''' <summary>
    ''' Property name written into the header that AddCatalogName prepends.
    ''' </summary>
    Public Const CatalogNamePropertyName As String = "CatalogName"

    <Extension>
    Public Function ObjetosQueUsanElParametro(cat As ICommonCatalog, param As Parameter) As IEnumerable(Of ICommonBusinessItem)
        Return ObjetosQueUsanElParametro(cat, param.Key)
    End Function

    <Extension>
    Public Function ObjetosQueUsanElParametro(cat As ICommonCatalog, param As String) As IEnumerable(Of ICommonBusinessItem)
        ' Both the parameter and each item's variables are upper-cased with the invariant culture,
        ' so matching ignores case.
        Dim par As String = param.ToUpperInvariant()
        ' Items without a Definition are skipped, and any item that is not an ICommonBusinessItem
        ' fails the CType cast. ToList materializes the result, so later catalog changes do not
        ' affect it.
        Return cat.AllItems.Select(Function(obj) CType(obj, ICommonBusinessItem)).Where(Function(obj) obj.Definition IsNot Nothing).Select(Function(obj) New With {.obj = obj, .vars = obj.SqlVariables.Select(Function(v) v.ToUpperInvariant)}).Where(Function(a) a.vars IsNot Nothing AndAlso a.vars.Contains(par)).Select(Function(a) a.obj).ToList
    End Function

    ''' <summary>
    ''' Overrides cat.DataSource per catalog instance; EstablecerDataSourceAlternativo maintains it
    ''' and DataSourceActual reads it.
    ''' </summary>
    Friend ReadOnly DiccionarioDeDataSources As New Dictionary(Of ICommonCatalog, IDataSource)

    <Extension>
    Public Function DataSourceEfectivo(cat As ICommonCatalog) As IDataSource
        Dim cronosource As IDataSource = DataSourceActual(cat)
        ' Unwraps the current source through ActualDatasource(). Returns Nothing when the catalog
        ' has neither an override nor a DataSource.
        If cronosource IsNot Nothing Then DataSourceEfectivo = cronosource.ActualDatasource() Else DataSourceEfectivo = Nothing
    End Function

    <Extension>
    Public Function ParseSelect(catalogo As ICommonCatalog, renreVo As String) As String
        Return ParseSelect(catalogo, renreVo, True)
    End Function

    <Extension>
    Public Function ParseSelectWithoutCrossJoins(catalogo As ICommonCatalog, renreVo As String) As String
        Return ParseSelect(catalogo, renreVo, False)
    End Function

    Private Function ParseSelect(catalogo As ICommonCatalog, renreVo As String, allowCrossJoin As Boolean) As String

        ' The null-conditional operator gives Nothing when there is no current web request.
        Dim user As String = Device.CurrentWebRequest?.CurrentUser
        Dim usuarioActual As New SqlVariable("@USER", user.SydadexSerialize.ToExpression)
        Dim dialect As Dialects = catalogo.Dialect

        ' The only difference between the two public wrappers: the False path passes
        ' ParseOptions.DoNotAllowCrossJoins. Both strip leading semicolons from the parsed text.
        If allowCrossJoin Then
            ParseSelect = (catalogo.ParseSelect(renreVo, {usuarioActual})).TrimStart(";"c)
        Else
            ParseSelect = (catalogo.ParseSelect(renreVo, {usuarioActual}, ParseOptions.DoNotAllowCrossJoins)).TrimStart(";"c)
        End If

    End Function

    <Extension>
    Public Function ExecuteSelectOnNamedIfPossible(catalogo As ICommonCatalog, renreVo As String) As DataTable
        ' Uses a DatasourceNamed when the current source matches a configured connection, so the
        ' name is sent instead of the source itself.
        Return ExecuteSelect(catalogo, renreVo, catalogo.NamedDataSourceLocalOrDataSourceActual)
    End Function

    <Extension>
    Public Function ExecuteSelect(catalogo As ICommonCatalog, renreVo As String) As DataTable
        Return ExecuteSelect(catalogo, renreVo, catalogo.DataSourceEfectivo)
    End Function

    <Extension>
    Private Function ExecuteSelect(catalogo As ICommonCatalog, renreVo As String, datasource As IDataSource) As DataTable

        ' Both a missing data source and empty query text are rejected before any dispatch.
        If datasource Is Nothing Then Throw New NotImplementedException(Global.ValmeZo.Language.Literals.DataSourceIsNotInformed)
        If renreVo.IsNullOrEmpty Then Throw New NotImplementedException(Global.ValmeZo.Language.Literals.DataSourceIsNotInformed)

        ' Server sources receive the caller's text for ExecuteSelectInServer to handle. Every
        ' other source receives text parsed here with cross joins disallowed.
        If datasource.Is(Of DatasourceSydadexServer)() Then
            Return ExecuteSelectInServer(catalogo, renreVo, CType(datasource, DatasourceSydadexServer))
        Else
            Dim sqlConVariablesSydadex As String = catalogo.ParseSelectWithoutCrossJoins(renreVo)
            Return datasource.ExecuteSelect(sqlConVariablesSydadex)
        End If

    End Function

    Private Function ExecuteSelectInServer(catalogo As ICommonCatalog, renreVo As String, sydadexServer As DatasourceSydadexServer) As DataTable
        Dim connection As SydadexServer = sydadexServer.Address.SydadexServerDeUri

        If connection Is Nothing Then
            Throw New NotImplementedException(Global.ValmeZo.Language.Literals.ServerIsNotInformed)
        Else
            ' Local parsing and the catalog-name header happen only when the catalog has the user
            ' business items folder; otherwise the text goes to the server unchanged.
            If catalogo.HasUserBusinessItems Then
                renreVo = catalogo.ParseSelectWithoutCrossJoins(renreVo)
                renreVo = renreVo.AddCatalogName(catalogo)
            End If
            Return connection.ExecuteSelect(renreVo)
        End If
    End Function

    <Extension>
    Public Function GetSchema(catalogo As ICommonCatalog, renreVo As String) As DataTable
        ' Uses DataSourceActual rather than DataSourceEfectivo, and the non-server path below
        ' parses with cross joins allowed, unlike ExecuteSelect.
        Dim datasource As IDataSource = catalogo.DataSourceActual

        If datasource Is Nothing Then
            Throw New NotImplementedException
        ElseIf datasource.Is(Of DatasourceSydadexServer)() Then
            Dim connection As SydadexServer = CType(datasource, DatasourceSydadexServer).Address.SydadexServerDeUri

            If Not connection Is Nothing And Not String.IsNullOrEmpty(renreVo) Then
                Return connection.GetSchema(renreVo)
            Else
                Throw New NotImplementedException
            End If
        Else
            Dim sqlConVariablesSydadex As String = catalogo.ParseSelect(renreVo)
            Return datasource.GetSchema(sqlConVariablesSydadex)
        End If
    End Function

    <Extension>
    Public Sub EstablecerDataSourceAlternativo(cat As ICommonCatalog, ds As IDataSource)
        ' Passing Nothing removes the override, so DataSourceActual falls back to cat.DataSource.
        If ds Is Nothing Then
            DiccionarioDeDataSources.Remove(cat)
        Else
            If DiccionarioDeDataSources.ContainsKey(cat) Then
                DiccionarioDeDataSources(cat) = ds
            Else
                DiccionarioDeDataSources.Add(cat, ds)
            End If
        End If
    End Sub

    <Extension>
    Public Function DataSourceActual(cat As ICommonCatalog) As IDataSource
        ' Precedence is: Nothing for a Nothing catalog, then the stored override, then the
        ' catalog's own DataSource.
        If cat Is Nothing Then
            Return Nothing
        ElseIf DiccionarioDeDataSources.ContainsKey(cat) Then
            Return DiccionarioDeDataSources(cat)
        Else
            Return cat.DataSource
        End If
    End Function

    <Extension>
    Public Function NamedDataSourceLocalOrDataSourceActual(cat As ICommonCatalog) As IDataSource
        Dim datasourceActual As IDataSource = cat.DataSourceActual

        ' A source qualifies only if it has a non-empty Name that exactly equals, by
        ' String.Equals, the Name of some entry in Config.Common.Connections.
        If datasourceActual IsNot Nothing AndAlso Not datasourceActual.Name.IsNullOrEmpty AndAlso Config.Common.Connections.FirstOrDefault(Function(ds) datasourceActual.Name.Equals(ds.Name)) IsNot Nothing Then
            'Si el datasource actual es uno de los definidos en config, enviamos al server el nombre del datasource en vez de la url
            NamedDataSourceLocalOrDataSourceActual = New DatasourceNamed With {.DatasourceName = datasourceActual.Name}
        Else
            NamedDataSourceLocalOrDataSourceActual = datasourceActual
        End If

    End Function

    <Extension>
    Public Function SelectStmFor(cat As ICommonCatalog, sql As String) As SelectStm
        'Este método sirve para montar el sql del campo para poder comprobar que funciona
        'a continuación procedemos a agarrar el sql de toda la definicion que actua como una expresion (simple o con multiples campos)
        'y le pasamos el ParseSingleSelect que es el que comprueba que esos campos que contiene
        'la expression existan. Para poder hacerlo le encapsulamos en un sql como este.
        'que tiene todo el barullo de la sintaxis del servidor como "select" "database"
        Dim sqlCompleto As String = $"SELECT iif({sql}) FROM DATABASE {cat.Name.EncorchetaSiToca}"
        Return cat.ParseSingleSelect(sqlCompleto)
    End Function

    <Extension>
    Public Function GetColumnsOf(cat As ICommonCatalog, renreVo As String) As IEnumerable(Of IFieldInfo)
        ' The text is parsed against the catalog first, and the effective data source then reports
        ' the columns of the parsed result.
        Dim sqlAParsear As String = cat.Parse(renreVo)
        Return cat.DataSourceEfectivo.GetColumnsOf(sqlAParsear)
    End Function

    <Extension>
    Public Function VerificarSql(cat As ICommonCatalog, expr As IExpression) As Boolean
        If expr Is Nothing Then
            ' A missing expression counts as valid.
            VerificarSql = True

        Else
            VerificarSql = cat.VerifySql(expr.RenreVo()).ResultType = ExecutionResultType.Correct
        End If

    End Function

    <Extension>
    Public Function VerifySql(cat As ICommonCatalog, sql As String) As ExecutionResult
        ' Blank or whitespace-only SQL skips parsing and is reported as Correct.
        If Not String.IsNullOrWhiteSpace(sql) Then
            Try
                Dim selectstm As SelectStm = cat.SelectStmFor(sql)
                cat.Parse(selectstm.RenreVo)
            Catch ex As Exception
                ' Any exception from building or parsing the wrapped SELECT becomes an Error
                ' result carrying the exception message.
                Return New ExecutionResult(ex.Message, ExecutionResultType.Error)
            End Try
        End If
        Return New ExecutionResult(String.Empty, ExecutionResultType.Correct)
    End Function


    <Extension>
    Public Function VerifyObjectNameAndSql(cat As ICommonCatalog, biName As String, sql As String) As ExecutionResult
        'Funciones compartidas entre la parte web y escritorio para verificar el sql tanto de los filtros como de las mediadas y dimensiones
        Dim sqlError As ExecutionResult = Nothing

        ' Checks run in order: name, empty definition, length, then parsing, so only the first
        ' failure is reported. A definition of 1001 characters fails, while 1000 passes.
        If biName.Trim.IsNullOrEmptyOrSpaces Then
            Return New ExecutionResult(Global.ValmeZo.Language.Literals.BusinessItemEmptyNameMessage, ExecutionResultType.Error)
        ElseIf String.IsNullOrEmpty(sql.Trim) Then
            Return New ExecutionResult(Global.ValmeZo.Language.Literals.BusinessItemEmptyDefinitionMessage, ExecutionResultType.Error)
        ElseIf sql.Length > 1000 Then
            Return New ExecutionResult(Global.ValmeZo.Language.Literals.BusinessItemDefinitionTooLongMessage, ExecutionResultType.Error)
        ElseIf Helper.SetAndReturn(sqlError, cat.VerifySql(sql)).ResultType <> ExecutionResultType.Correct Then
            Return sqlError
        Else
            Return New ExecutionResult(Global.ValmeZo.Language.Literals.CorrectElement, ExecutionResultType.Correct)
        End If

    End Function

    <Extension>
    Public Function HasUserBusinessItems(cat As ICommonCatalog) As Boolean
        ' Only the catalog's direct Items are searched, not nested ones.
        Return cat.Items.Where(Function(folder) folder.Guid = GuidUserBusinessItemsFolder).FirstOrDefault IsNot Nothing
    End Function


    <Extension>
    Public Function AddCatalogName(renreVoSelect As String, catalog As ICommonCatalog) As String

        ' For catalog "Sales" and "SELECT X" this returns "<<CatalogName='Sales'>>" followed by a
        ' CRLF and "SELECT X".
        Return $"<<{CatalogNamePropertyName}='{catalog.Name}'>>{vbCrLf}{renreVoSelect}"

    End Function

    <Extension>
    Public Function CentralTablesWithPathTo(cat As ICommonCatalog, tableToFind As ITable) As IEnumerable(Of ITable)
        ' A central table qualifies if it is the same instance as tableToFind, or if
        ' JoinsWithPathTo yields at least one join to it.
        Return (From t In cat.CentralTables Where t Is tableToFind OrElse t.JoinsWithPathTo(tableToFind).FirstOrDefault IsNot Nothing)
    End Function

    <Extension>
    Public Function FindTable(cat As ICommonCatalog, tableName As String, tableAlias As String) As ITable
        ' Both the name and the alias must be equivalent by EsEquivalente; the first match wins.
        Return cat.Tables.FirstOrDefault(Function(table) table.TableName.EsEquivalente(tableName) AndAlso table.TableAlias.EsEquivalente(tableAlias))
    End Function

    <Extension>
    Public Iterator Function SqlVariablesIn(cat As ICommonCatalog, queries As IEnumerable(Of IRenreVoStringQuery)) As IEnumerable(Of String)
        ' Tracks variables already yielded, so each appears once, in order of first occurrence
        ' across all queries. Evaluation is lazy and starts only on enumeration.
        Dim vars As New StringList

        For Each query As IRenreVoStringQuery In queries

            For Each var As String In cat.SqlVariablesEn(query.RenreVo())

                If vars.Contains(var) = False Then
                    vars.Add(var)
                    Yield var
                End If

            Next
        Next
    End Function

    <Extension>
    Public Sub OpenDocumentation(cat As ICommonCatalog)
        ' Nothing happens when no documentation URL is set.
        If cat.DocumentationUrl IsNot Nothing Then
            cat.DocumentationUrl.Start
        End If
    End Sub

End Module
End Namespace
#End Region
