' Extension methods for business items that resolve localized names, data types, display formats,
' tooltips, documentation and authorization, and that build and cache list-of-values and
' map-coordinate queries. Many helpers first go through ActualCommonBusinessItem, so they read
' from the item returned by ActualBusinessItem. The SQL text built by QueryLov is the cache key
' for GetDataType, GetLovDataTable and Hierarchy. As a result, items that produce identical LOV
' SQL share one cached type, table and hierarchy. ForgetListOfValues and ForgetAllListOfValues
' evict only the table and hierarchy caches. Coordinates are cached separately, keyed by the text
' from QueryForCoordinates.
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql
Imports ValmeZo.Language

Public Module ExtensionesDeBusinessItem

    ''' <summary>
    ''' Maps QueryLov SQL text to a column type recorded by GetDataType. Neither ForgetListOfValues
    ''' nor ForgetAllListOfValues removes entries from it.
    ''' </summary>
    Friend DiccionarioDeTipos As New Dictionary(Of String, Type)


    <Extension()>
    Function ActualCommonBusinessItem(item As IBusinessItem) As ICommonBusinessItem
        ' CType throws InvalidCastException if ActualBusinessItem is not an ICommonBusinessItem,
        ' so every helper built on this one assumes that it is.
        Return CType(item.ActualBusinessItem, ICommonBusinessItem)
    End Function

    <Extension()>
    Function DefaultLanguage(objeto As ICommonBusinessItem) As Languages

        ' If Catalog is Nothing, or its DefaultLanguage is unset, the null-propagated result is
        ' Nothing and IfIsNull substitutes Languages.SystemLanguage.
        Dim idioma = (CType(objeto.Catalog, ICommonCatalog)?.DefaultLanguage).IfIsNull(New Languages?(Languages.SystemLanguage))
        Return idioma
    End Function

    ''' <summary>
    ''' Devuelve el nombre localizado en función del catálogo en ejecución
    ''' </summary>
    <Extension()> Function CurrentLocalizedName(objeto As ICommonBusinessItem) As String
        ' With no catalog there is no selected language, so the untranslated Name is interpolated
        ' with a fresh EngineContext. Otherwise the catalog's selected language picks the
        ' translation through NameLocalized.
        Dim cat = objeto?.Catalog?.Cast(Of ICommonCatalog)
        If cat Is Nothing Then
            Return objeto.Name.Interpolate(New EngineContext)
        Else
            Dim lang = cat.GetSelectedLanguage
            Return objeto.NameLocalized(lang)
        End If
    End Function

    <Extension()>
    Function NameLocalized(objeto As ICommonBusinessItem, lang As Languages) As String

        ' Translations are read from the underlying item, and the catalog's EngineContext is used
        ' for interpolation.
        Dim proprio = objeto.ActualCommonBusinessItem
        Dim translatio = proprio.Translations?.GetTranslationIn(lang)
        Dim translate = translatio?.Translate
        Dim nombre = proprio.Name
        ' Name is kept when there are no translations, none for lang, or an empty one. For
        ' example, Name "Sales" with a translation "Ventas" in lang yields "Ventas", which is then
        ' interpolated.
        If Not translate.IsNullOrEmpty Then nombre = translate

        Return nombre.Interpolate(proprio.CommonCatalog.EngineContext)

    End Function

    <Extension()>
    Function LocalizedLanguages(objeto As ICommonBusinessItem) As IEnumerable(Of Languages)

        ' An item without Translations yields an empty list. ToList returns a snapshot rather than
        ' a live query.
        Dim translations = objeto.ActualCommonBusinessItem.Translations.EmptyIfNull
        Return translations.Select(Function(t) t.Language).ToList

    End Function

    <Extension()>
    Function Translation(item As ICommonBusinessItem, lang As Languages) As ITranslation

        ' Returns Nothing when the item has no Translations collection or no entry in lang.
        Return item.ActualCommonBusinessItem.Translations?.GetTranslationIn(lang)

    End Function

    <Extension()>
    Function ExistLocalizedNameIn(objeto As ICommonBusinessItem, lang As Languages) As Boolean
        ' True whenever a translation entry exists for lang, even one with empty text, although
        ' NameLocalized would then fall back to Name.
        Return objeto.LocalizedLanguages.Contains(lang)
    End Function

    <Extension()>
    Function GetDataType(objeto As ICommonBusinessItem) As Type
        ' An explicit DataType always wins. Otherwise the type is inferred from the schema of the
        ' item's LOV query, and any failure during inference yields Object.
        Dim mom = objeto.ActualCommonBusinessItem

        If mom.DataType IsNot Nothing Then Return mom.DataType

        Try

            Dim sqlLov = QueryLov(mom)

            ' A cache hit avoids a database round trip. Items sharing the same LOV SQL share the
            ' cached type.
            If DiccionarioDeTipos.ContainsKey(sqlLov) Then Return DiccionarioDeTipos(sqlLov)
            ' Only the column types of the result are used, so an empty table is requested for the
            ' LOV SQL.
            Dim dt As DataTable =
                    mom.Catalog.Cast(Of ICommonCatalog).GetEmptyTable(sqlLov)

            DiccionarioDeTipos.Add(sqlLov, dt.Columns(SpecialColumnNames.Item.DescriptionAttribute).DataType)

            ' Column 0 is the first SELECT entry built by QueryLov, which is the item definition.
            Return dt.Columns(0).DataType   '__ 2023/10/18, cambia a la columna de datos y no a la de descripción del item .

        Catch
            ' Any exception, such as a failed query or a missing column, is swallowed and reported
            ' as Object.
            Return GetType(Object)
        End Try

    End Function

    <Extension()>
    Function IsDataTypeMissing(bi As ICommonBusinessItem) As Boolean
        ' Folders and filters never carry a data type, so they never count as missing one.
        Return (Not bi.EsCarpeta) AndAlso (Not bi.EsFiltro) AndAlso (bi.DataType Is Nothing)
    End Function

    <Extension()>
    Function HasListOfValues(bi As ICommonBusinessItem) As Boolean

        ' Only dimensions can have a list of values here.
        If Not bi.EsDimension Then Return False
        ' AndAlso binds tighter than OrElse, so the result is true when LovEnabled is True or
        ' unset, and false only for an explicit False.
        Return bi.LovEnabled.HasValue AndAlso bi.LovEnabled.Value OrElse Not bi.LovEnabled.HasValue

    End Function

    ''' BIEN Devuelve verdadero si un bi puede mostra datos al desplegar si lista de valores
    ''' Siempre es falso para carpetas y filros. Otros casos es verdadero si no se ha desavilitado
    ''' lista de valores
    <Extension> Public Function HasListOfValue(objeto As ICommonBusinessItem) As Boolean
        ' Unlike HasListOfValues, this one excludes only folders and filters, so indicators can
        ' also report a list of values.
        If objeto.EsCarpeta Or objeto.EsFiltro Then
            Return False
        Else
            ' True when LovEnabled is unset or True.
            Return objeto.LovEnabled.IsNull OrElse objeto.LovEnabled
        End If
    End Function

    <Extension> Function TryHierarchicalListOfValues(objeto As ICommonBusinessItem) As List(Of Object)
        ' A Nothing item or any exception from loading yields an empty list, so callers never see
        ' a failure and cannot tell an error from an empty list.
        Try
            If objeto Is Nothing Then
                Return New List(Of Object)
            Else
                Return objeto.HierarchicalListOfValues
            End If

        Catch ex As Exception
            Return New List(Of Object)
        End Try
    End Function

    <Extension> Function TryListOfValues(objeto As ICommonBusinessItem) As List(Of Object)
        ' Same contract as TryHierarchicalListOfValues, but for the flat distinct list.
        Try
            If objeto Is Nothing Then
                Return New List(Of Object)
            Else
                Return objeto.ListOfValues
            End If

        Catch ex As Exception
            Return New List(Of Object)
        End Try
    End Function

    <Extension()>
    Function IsHierarchicalDimension(obj As ICommonBusinessItem) As Boolean
        ' Both the id and parent-id columns are required, because QueryLov only then emits the Id
        ' and IdParent columns from which a hierarchy can be built.
        Return obj.EsDimension AndAlso obj.IdColumn IsNot Nothing AndAlso obj.IdParentColumn IsNot Nothing
    End Function

    <Extension>
    Function GetIdsByName(obj As IBusinessItem, memberName As String) As IEnumerable(Of Object)

        ' Ids can only be looked up when the item has an id column.
        If CType(obj, ICommonBusinessItem).IdColumn Is Nothing Then Throw New NotExpectedException

        ' If the member name is not found, EmptyIfNull yields an empty sequence. The Select is
        ' deferred, so Single throws only when the result is enumerated and a member has zero or
        ' several id values.
        Dim ids = (obj.Cast(Of CommonBusinessItem).Hierarchy.GetItemByName(memberName)?.AllItems).EmptyIfNull.
                        Select(Function(item) item.IdValues.Single)

        Return ids

    End Function

    <Extension>
    Function IdColumnAlias(obj As ICommonBusinessItem) As String
        ' Including the Guid keeps aliases distinct for items with the same name. For example,
        ' Name "Region" with Guid "g1" gives "id Region g1".
        Return $"id {obj.Name} {obj.Guid}"
    End Function

    ''' <summary>
    ''' Caches LOV result tables by their QueryLov SQL text and is shared across threads.
    ''' </summary>
    Private DicLovDatatables As New Concurrent.ConcurrentDictionary(Of String, DataTable)

    <Extension>
    Function GetLovDataTable(obj As ICommonBusinessItem) As DataTable
        Dim sqlLov = QueryLov(obj)
        ' ConcurrentDictionary.GetOrAdd may run the factory more than once under contention, but
        ' it stores and returns a single table. LovStatement rebuilds the same SQL that forms the
        ' key.
        Return DicLovDatatables.GetOrAdd(sqlLov,
                                         Function()
                                             Dim sql = obj.LovStatement
                                             Return DirectCast(obj.Catalog, ICommonCatalog).ExecuteQuery(sql, Nothing)
                                         End Function)
    End Function

    <Extension>
    Function LovStatement(obj As ICommonBusinessItem) As IQueryStatement
        ' The description is formatted with the item name so that the executed query is labelled
        ' as this item's list of values.
        Dim queryLov As IQueryStatement = obj.QueryLov.ToQueryStatement(Nothing)
        queryLov.Description = String.Format(Literals.ListOfValuesParameterBetweenParentheses, obj.Name)
        Return queryLov
    End Function


    Private DicHierarchies As New Concurrent.ConcurrentDictionary(Of String, Hierarchy)

    <Extension>
    Function Hierarchy(obj As ICommonBusinessItem) As Hierarchy
        ' Returns Nothing without an id column. FormatValue and HierarchicalListOfValues call this
        ' only after IsHierarchicalDimension has confirmed one.
        If obj.IdColumn Is Nothing Then Return Nothing

        Dim sqlLov = QueryLov(obj)
        ' The hierarchy is built once per distinct LOV SQL and then reused until it is forgotten.
        Return DicHierarchies.GetOrAdd(sqlLov, Function() New Hierarchy(obj))

    End Function

    ''' <summary>
    ''' Permite forzar que volvamos a refrescar el Datatable que nos sirve de lista de valores
    ''' </summary>
    Sub ForgetAllListOfValues()
        ' Clears only the table and hierarchy caches. DiccionarioDeTipos and
        ' DiccionarioDeCoordenadas keep their entries.
        DicLovDatatables.Clear()
        DicHierarchies.Clear()
    End Sub
    <Extension>
    Sub ForgetListOfValues(obj As ICommonBusinessItem)
        ' Removing by SQL key also drops the cached entries of every other item whose LOV SQL is
        ' identical.
        Dim sqlLov = QueryLov(obj)
        DicLovDatatables.RemoveIfExists(sqlLov)
        DicHierarchies.RemoveIfExists(sqlLov)
    End Sub

    <Extension()>
    Function HierarchicalListOfValues(objeto As ICommonBusinessItem) As List(Of Object)
        ' Hierarchical dimensions return values from the hierarchy, while the others return the
        ' flat distinct values of the description column.
        If objeto.IsHierarchicalDimension Then
            Return objeto.Hierarchy.ListOfValues
        Else
            Return objeto.ListOfValues
        End If

    End Function

    <Extension()>
    Function ListOfValues(objeto As ICommonBusinessItem) As List(Of Object)

        ' Goes through GetLovDataTable, so the database is queried only on the first call per LOV
        ' SQL.
        Return objeto.GetLovDataTable.DistinctValues(SpecialColumnNames.Item.DescriptionAttribute)

    End Function

    <Extension()>
    Function QueryLov(objeto As ICommonBusinessItem) As String

        ' The SQL text is also a cache key, so any change to its layout changes which items share
        ' cached tables, types and hierarchies.
        Dim objetoPrimigenio = objeto.ActualCommonBusinessItem

        Dim sql As New Text.StringBuilder
        ' ORDER BY uses a column position. Position 1 is the definition and becomes 2 when an
        ' order expression is added as the second column.
        Dim campoOrder As String = "1"

        sql.AppendLine("SELECT")
        ' The definition is always the first column, aliased as the description column that
        ' GetDataType and ListOfValues read.
        Dim partes As New List(Of String)({$"{objetoPrimigenio.Definition.RenreVo} AS [{SpecialColumnNames.Item.DescriptionAttribute}]"})

        If objetoPrimigenio.LovOrderBy IsNot Nothing Then
            campoOrder = "2"
            ' For example, with LovOrderBy and IdColumn set but no parent: SELECT definition,
            ' min(order expression), id column FROM DATABASE catalog, followed by ORDER BY 2 and
            ' the order mode.
            partes.Add($"min({objetoPrimigenio.LovOrderBy.RenreVo}) AS [{SpecialColumnNames.Order.DescriptionAttribute}]")
        End If

        If objetoPrimigenio.IdColumn IsNot Nothing Then partes.Add($"{objetoPrimigenio.IdColumn.RenreVo} AS [{SpecialColumnNames.Id.DescriptionAttribute}]")
        If objetoPrimigenio.IdParentColumn IsNot Nothing Then partes.Add($"{objetoPrimigenio.IdParentColumn.RenreVo} AS [{SpecialColumnNames.IdParent.DescriptionAttribute}]")

        ' Selected parts are comma-joined one per line and indented.
        sql.AppendLine(partes.JoinCommaLines.Tabulado)
        sql.AppendLine($"FROM DATABASE {objetoPrimigenio.Catalog.Name.EncorchetaSiToca} {LovPredicateRenreVo(objetoPrimigenio)} ")
        ' Trim drops the trailing space when LovOrderMode renders as empty text.
        sql.AppendLine($"ORDER BY {campoOrder} {objetoPrimigenio.LovOrderMode.RenreVo}".Trim)
        Return sql.ToString

    End Function

    Private Function LovPredicateRenreVo(bi As ICommonBusinessItem) As String
        ' With no predicate, the FROM line gets only an empty string and therefore has no WHERE
        ' clause.
        Return If(bi.LovPredicate Is Nothing, String.Empty, $"WHERE {bi.LovPredicate.RenreVo}")
    End Function


    ''' <summary>
    ''' Dada un BusinessItem, nos devuelve el listado de coordenadas con su nombre y sus datos de LAT, LONG o MAP,
    ''' Si ya tenía los datos cargados lo reutiliza y sino lo carga y lo guarda en el diccionario.
    ''' Con el parámetro opcional confirmamos que quieres sobreescribir los datos por ser distintos de futuras consultas
    ''' </summary>
    ''' <param name="objeto">A nivel de catálogo, vamos a verificar si existe el mapa asociado a esta consulta</param>
    ''' <param name="sobrescribir">Opcional. Por defecto = FALSO. Si es TRUE vuelve a cargar los datos separando datos que puedan cambiar</param>
    ''' <returns></returns>
    <Extension>
    Function ListadoDeCoordenadas(objeto As ICommonBusinessItem) As IEnumerable(Of Coordinate)
        ' Passes False, so cached coordinates are reused when present.
        Return objeto.ListadoDeCoordenadas(False)
    End Function
    ''' <summary>
    ''' Keyed by the SQL from QueryForCoordinates and cleared by none of the Forget methods.
    ''' </summary>
    Friend ReadOnly DiccionarioDeCoordenadas As New Dictionary(Of String, IEnumerable(Of Coordinate))

    <Extension>
    Function ListadoDeCoordenadas(objeto As ICommonBusinessItem, sobrescribir As Boolean) As IEnumerable(Of Coordinate)
        ' Returns Nothing, not an empty sequence, when the item has no usable geography setup, so
        ' callers must check for it.
        If objeto.AreGeographyFieldsConfigured = False Then Return Nothing

        Dim sql = objeto.QueryForCoordinates
        ' Reloads when forced or on the first request for this SQL. The indexer assignment below
        ' replaces any previous entry.
        If sobrescribir Or DiccionarioDeCoordenadas.ContainsKey(sql) = False Then
            Dim resLov = objeto.Catalog.Cast(Of ICommonCatalog).ExecuteQuery(sql)

            Dim coords = resLov.Rows.Cast(Of Object)() _
                       .Select(Function(r As Object) DirectCast(r, DataRow)) _
                       .Where(Function(r As DataRow)
                                  ' Rows without a name are always dropped.
                                  If r("Name") Is DBNull.Value Then Return False
                                  ' Bubble maps need both latitude and longitude, and shape maps
                                  ' need a map id. When both are configured, a row must satisfy
                                  ' both rules.
                                  If objeto.IsBubleMapConfigured AndAlso
                                    ((r("Latitude") Is DBNull.Value) OrElse (r("Longitude") Is DBNull.Value)) Then Return False
                                  If objeto.IsShapeMapConfigured AndAlso (r("MapId") Is DBNull.Value) Then Return False
                                  Return True
                              End Function) _
                       .Select(Function(r As DataRow) New Coordinate(r)).ToList
            ' The filtered list is materialized before caching, so later reads do not query the
            ' database again.
            DiccionarioDeCoordenadas.Item(sql) = coords
            Return coords

        Else
            Return DiccionarioDeCoordenadas(sql)

        End If

    End Function

    <Extension>
    Function QueryForCoordinates(bi As ICommonBusinessItem) As String
        Dim sql As New Text.StringBuilder

        ' A missing expression becomes the literal NULL, so all four columns always exist for the
        ' row filter to index by name.
        Dim CronoExpOrNull = Function(exp As IExpression) As String
                                 Return If(exp Is Nothing, "NULL", exp.RenreVo)
                             End Function

        ' The aliases come from NameOf on Coordinate members, so they match the "Name", "MapId",
        ' "Latitude" and "Longitude" names read in ListadoDeCoordenadas.
        sql.AppendLine($"Select {bi.Definition.RenreVo} As {NameOf(Coordinate.Name)},")
        sql.AppendLine($"{CronoExpOrNull(bi.GeographyIdFieldLinkToMapAttribute)} As {NameOf(Coordinate.MapId)},")
        sql.AppendLine($"{CronoExpOrNull(bi.GeographyLatitudeField)} As {NameOf(Coordinate.Latitude)},")
        sql.AppendLine($"{CronoExpOrNull(bi.GeographyLongitudeField)} As {NameOf(Coordinate.Longitude)}")
        sql.AppendLine($"FROM DATABASE {bi.Catalog.Name.EncorchetaSiToca}")

        Return sql.ToString
    End Function


    'VerificaciÓn si podemos crear coordenadas para un bi
    <Extension> Function AreGeographyFieldsConfigured(bi As ICommonBusinessItem) As Boolean
        ' AndAlso binds before OrElse, so this means geography dimension with a bubble map, or any
        ' shape map configuration, even without IsGeographyDimension.
        Return bi.IsGeographyDimension AndAlso bi.IsBubleMapConfigured OrElse bi.IsShapeMapConfigured
    End Function
    <Extension> Function IsBubleMapConfigured(bi As ICommonBusinessItem) As Boolean
        ' A bubble map requires both latitude and longitude expressions.
        Return bi.GeographyLatitudeField IsNot Nothing AndAlso bi.GeographyLongitudeField IsNot Nothing
    End Function
    <Extension> Function IsShapeMapConfigured(bi As ICommonBusinessItem) As Boolean
        ' A shape map requires a map attribute name and an expression linking rows to it.
        Return Not bi.MapAttribute.IsNullOrEmpty AndAlso bi.GeographyIdFieldLinkToMapAttribute IsNot Nothing
    End Function

    '_________________________________________________________________________________
    ' Funciones de interés para montar templates
    '_________________________________________________________________________________

    <Extension()>
    Function DisplayFormat(obj As ICommonBusinessItem, engine As EngineContext) As String
        ' Returns Nothing when the item is Nothing.
        Return obj.GetCurrentFormat(engine)?.DisplayFormat
    End Function

    <Extension()>
    Function GetCurrentFormat(obj As ICommonBusinessItem, engine As EngineContext) As IFormat
        ' Fallbacks are tried in a fixed order, and the first match wins.
        If obj Is Nothing Then Return Nothing

        If Not obj.Format.IsNullOrEmpty Then Return obj.Format

        ' The name checks come before DataType, so an item named "Margin %" with no Format gets
        ' PercentageFormat(1) whatever its declared type.
        If obj.Name.Contains("€") Then Return New CurrencyFormat(2)
        If obj.Name.Contains("%") Then Return New PercentageFormat(1)

        If obj.DataType IsNot Nothing Then Return obj.DataType.DefaultStringFormat.ToFormat

        ' A definition that is just a variable takes its format from the variable's expression in
        ' this engine context.
        If obj.Definition.IsVariableName(engine) Then
            Return obj.Definition.VariableExpression(engine).DefaultStringFormat(engine).ToFormat
        End If

        ' An indicator with no other hint gets a number format with 0 decimals.
        If obj.EsIndicador Then Return New NumberFormat(0)

        Return obj.Definition.DefaultStringFormat(engine).ToFormat

    End Function


    <Extension()>
    Function FindItemByIdentifier(objs As IEnumerable(Of IBusinessItem), identificador As String) As ICommonBusinessItem

        ' Matches either an exact Guid or an equal name, and the first match in sequence order
        ' wins.
        Return objs.FirstOrDefault(Function(o) o.Guid = identificador OrElse o.Name.EsIgualA(identificador))
    End Function

    <Extension()>
    Function ToolTipAdvanced(bi As ICommonBusinessItem) As String
        ' A Nothing Definition gives Nothing, which String.Join treats as empty text.
        Dim tool As String() = {bi.Description, bi.Definition?.RenreVo}
        Dim acumulado = String.Join(vbCrLf & vbCrLf, tool).TrimAllWhitespace
        ' Returns Nothing instead of an empty string when both the description and the definition
        ' are blank.
        Return If(acumulado.Length > 0, acumulado, Nothing)
    End Function

    <Extension()>
    Function GetToolTip(bi As ICommonBusinessItem) As String

        ' Holding Control switches from the plain description to the description plus the rendered
        ' definition.
        Return If(Device.IsControlKeyDown, bi.ActualCommonBusinessItem.ToolTipAdvanced, bi.ActualCommonBusinessItem.Description)

    End Function

    <Extension()>
    Function FormatValue(obj As ICommonBusinessItem, value As Object) As String

        ' DBNull and the SelectAll marker are shown as fixed texts before any format is applied.
        If value Is DBNull.Value Then Return "NULL"
        If value Is SelectAll.Value Then Return Literals.All

        If obj IsNot Nothing Then
            ' No engine context is passed, so formats that depend on a variable are resolved with
            ' Nothing.
            Dim formatDefault = obj.DisplayFormat(Nothing)
            Dim format = $"{{0:{formatDefault}}}"
            Dim txtValue = String.Format(format, value)

            If obj.IsHierarchicalDimension Then
                ' Hierarchy members are matched to the value by Name. Each call scans every
                ' member.
                Dim ItemEnJerarquia = obj.Hierarchy.AllItems.FirstOrDefault(Function(hi) hi.Name.IsEqual(value))
                If ItemEnJerarquia IsNot Nothing Then
                    ' Three spaces per ancestor are added. For example, a member with two
                    ' ancestors gets a six-space prefix.
                    Dim espacios = New String(" "c, (ItemEnJerarquia.AllParents.Count * 3))
                    txtValue = $"{espacios}{txtValue}"
                End If
            End If
            Return txtValue
        Else
            ' Without an item, the value is shown with ToString, and a Nothing value gives
            ' Nothing.
            Return value?.ToString
        End If
    End Function


    <Extension>
    Function SQLConGuids(obj As ICommonBusinessItem) As String
        Return obj.Definition.RenreVoWithGuids
    End Function

    <Extension()>
    Function IncludesAnyItemOf(obj As ICommonBusinessItem, wanted As IEnumerable(Of ICommonBusinessItem)) As Object

        'La idea es ver si algún items puede llegar a ser cualquiera de éstos..
        'Al menos uno de los poporcionados, y sino habría que contestar negativamente
        'Por otra parte, obj sólo podría llegar a las grandes si alguno de sus items as coherente
        For Each child As ICommonBusinessItem In obj.Items.EmptyIfNull
            ' The return type is Object holding a Boolean, so each recursive result has to be
            ' converted with CBool.
            If CBool(child.IncludesAnyItemOf(wanted)) Then Return True
        Next

        Return wanted.Contains(obj)

    End Function


    '___________________ Funciones  para simplificar Extensiones SQL____________________________________________
    ''' <summary>
    ''' Convierte un objeto que podría ser del tipo indicado, o None
    ''' </summary>
    <Extension>
    Function IfType(Of T)(obj As Object) As T
        ' When obj is not a T, the result is Nothing for reference types and the default value for
        ' value types.
        If IsType(Of T)(obj) Then
            Return CType(obj, T)
        Else
            Return Nothing
        End If
    End Function

    <Extension()>
    Public Function IsType(Of T)(obj As Object) As Boolean
        ' Nothing is never considered to be of any type.
        If obj Is Nothing Then Return False
        Return obj.GetType.IsType(Of T)

    End Function


    ''' <summary>
    ''' Returns true iff item has a valid Url for documentation.
    ''' </summary>
    <Extension>
    Function HasValidUrlDocumentation(item As ICommonBusinessItem) As Boolean

        Dim urlString = item.UrlDocumentation
        ' A missing URL becomes False through ByDefaultFalse.
        Return (urlString?.IsValidAbsoluteUri).ByDefaultFalse
    End Function

    <Extension>
    Sub OpenItemDocumentation(item As ICommonBusinessItem)


        ' A valid URL is opened directly.
        If item.HasValidUrlDocumentation Then
            Dim url = item.UrlDocumentation
            url.ProcessStart
        Else
            ' A non-empty but invalid URL shows a message and returns without falling back to
            ' generated documentation.
            If item.UrlDocumentation.IsNotNullOrEmpty Then
                UserInteraction.Box(String.Format(Literals.UrlIncorrectFormatParameterBetweenQuotes, item.UrlDocumentation))
                Return
            End If

            ' With no URL at all, an HTML file is generated from the stored documentation and
            ' opened.
            Dim fileName = item.GenerateBusinessItemDocumentationFile
            If fileName IsNot Nothing Then

                fileName.Start

            Else

                UserInteraction.Box(String.Format(Literals.TheBusinessItemParameterBetweenQuotesIsNotDocumented, item.Name))
            End If
        End If

    End Sub

    <Extension>
    Function GenerateBusinessItemDocumentationFile(item As ICommonBusinessItem) As IO.FileInfo
        Dim documentacion As String = Nothing
        ' An existing documentation file takes priority. Otherwise the text is read only for items
        ' that report themselves as documented.
        If item.HasDocumentationFileNow Then
            documentacion = item.DocumentationLocation.ReadAllText
        Else
            If DirectCast(item, IDocumentable).IsDocumented Then
                documentacion = item.ReadDocumentationOrDefault
            End If
        End If

        If documentacion.IsNotNullOrEmpty Then
            Dim fileDocumentation = item.DocumentationFile
            ' All documentation files are regenerated before this item's extended HTML is built
            ' and written to DocumentationFile.
            item.GenerateAllDocumentationFiles
            Dim xDocument = DirectCast(item, IDocumentableTreeItem).GenerateExtendedDocumentationHtml(documentacion)

            ' The file is rewritten on every call, even when it already exists.
            fileDocumentation.WriteText(xDocument.ToString)

            Return fileDocumentation
        Else
            Return Nothing
        End If

    End Function

    <Extension>
    Sub OpenCatalogDocumentation(item As ICommonBusinessItem)
        item.CommonCatalog.OpenCatalogDocumentation
    End Sub

    <Extension()>
    Function CommonCatalog(item As ICommonBusinessItem) As ICommonCatalog
        Return item.Catalog
    End Function

    <Extension>
    Function TranslationHash(bi As ICommonBusinessItem) As String
        Return bi.Name.TranslationHash
    End Function

    <Extension()>
    Function IsHyperlink(bi As ICommonBusinessItem) As Boolean
        Return bi.Format.IsHyperlink
    End Function
    <Extension()>
    Function IsImage(bi As ICommonBusinessItem) As Boolean
        Return bi.Format.IsImage
    End Function

    <Extension()>
    Function IsNumeric(bi As ICommonBusinessItem) As Boolean
        ' Uses GetDataType, so when no DataType is declared this may run the LOV schema query.
        Return bi.GetDataType.IsNumericType
    End Function


    <Extension()>
    Function ActualAggregationFunction(bi As ICommonBusinessItem) As AggregationTypes
        If bi Is Nothing Then Return AggregationTypes.None
        ' A value of 0 means no aggregation function was set, so any non-zero value is returned as
        ' is.
        If Not bi.AggregationFunction = 0 Then Return bi.AggregationFunction

        ' devolvemos por defecto función de tipo SUM para indicadores numéricos
        If bi.EsIndicador AndAlso bi.IsNumeric Then Return AggregationTypes.Sum

        ' resto de casos
        Return AggregationTypes.None
    End Function

    <Extension>
    Function DocumentationLocation(bi As ICommonBusinessItem) As FileLocation
        Return bi.CommonCatalog.DocumentationFileOf(bi)
    End Function

    <Extension>
    Function HasDocumentationFileNow(bi As ICommonBusinessItem) As Boolean
        Return bi.CommonCatalog.HasDocumentationFileNow(bi)
    End Function
    <Extension>
    Function HasDocumentationFile(bi As ICommonBusinessItem) As Boolean
        Return bi.CommonCatalog.HasDocumentationFile(DirectCast(bi, IDocumentableTreeItem))
    End Function
    <Extension>
    Function ExistsDocumentation(bi As ICommonBusinessItem) As Boolean
        Return bi.HasValidUrlDocumentation OrElse bi.HasDocumentationFile
    End Function

    ''' <summary>
    ''' Indica si la definición consiste exclusivamente en un campo de una tabla
    ''' </summary>
    <Extension>
    Function IsColumnName(bi As IBusinessItem) As Boolean
        ' A Nothing item or definition gives False.
        Return (bi?.Definition?.IsColumnName).ByDefaultFalse
    End Function

    ''' <summary>
    ''' Indica si la definición pertenece exclusivamente a una tabla determinada
    ''' </summary>
    <Extension>
    Function IsColumnFrom(bi As IBusinessItem, table As ITable) As Boolean

        ' Requires exactly one table used, equivalent to table with the same alias. The Count
        ' check guarantees that Single finds one element.
        Return bi.IsColumnName AndAlso
            bi.TablesUsed.EmptyIfNull.Count = 1 AndAlso
            bi.TablesUsed.Single.EsTablaEquivalenteConMismoAlias(table)

    End Function


    <Extension()>
    Function UniqueName(bi As ICommonBusinessItem) As String
        Dim item = bi.ActualBusinessItem
        ' Duplicate names get NameWithGuid so they can be told apart.
        If item.IsDuplicate Then
            Return item.NameWithGuid
        Else
            Return item.Name.EncorchetaSiToca
        End If
    End Function

    '_________________________________________________________________________________

    <Extension> Function IsAuthorized(bi As ICommonBusinessItem, user As AuthenticatedUser) As Boolean
        ' The user is passed through AnonymousIfNull before the authorization check is made.
        Return user.AnonymousIfNull.IsAuthorized(bi)
    End Function

    <Extension()>
    Function AuthorizedBusinessItems(items As IEnumerable(Of IBusinessItem), user As AuthenticatedUser) As List(Of ICommonBusinessItem)
        ' A Nothing sequence gives Nothing. Items without Authorizations are always kept, and
        ' DirectCast throws for items that are not ICommonBusinessItem.
        Return items?.Select(Function(item) DirectCast(item, ICommonBusinessItem)).
                Where(Function(item) item.Authorizations Is Nothing OrElse item.IsAuthorized(user)).ToList
    End Function

    <Extension()> Function CalculateDefaultObjectNature(item As ICommonBusinessItem) As ObjectNature
        ' Only dimensions get a special nature, and the hierarchy check takes precedence over the
        ' hyperlink check.
        If item.EsDimension Then
            If item.IsHierarchicalDimension Then Return ObjectNature.HierarchyItem
            If item.Format.IsHyperlink Then Return ObjectNature.HiperlinkItem

        End If
        Return ObjectNature.Default
    End Function

    <Extension()> Function GetValidShortName(item As ICommonBusinessItem, cat As ICommonCatalog, localized As Boolean) As String

        Dim engine = cat.EngineContext
        ' ShortName is used when it is set and either localization is not wanted or the default
        ' language is selected.
        If item.ShortName.IsNotNullOrEmpty AndAlso (Not localized OrElse cat.SelectedLanguageIsDefault) Then
            Return item.ShortName.Interpolate(engine)
        ElseIf localized Then
            ' When localized, an item with no usable short name falls back to the translated name.
            Return item.CurrentLocalizedName
        Else
            ' When not localized and there is no short name, the raw Name is returned without
            ' interpolation.
            Return item.Name
        End If
    End Function

    <Extension()> Function AllTablesUsed(item As ICommonBusinessItem) As List(Of ITable)
        Dim toReturn = item.TablesUsed

        ' Adds tables from the item's other expressions only when they are not equivalent to a
        ' table of the definition. Tables in res are not compared with each other.
        Dim res = item.AllExpressionsButDefinition.SelectMany(Function(exp) exp.TablesUsed).Where(Function(t) toReturn.FirstOrDefault(Function(udTable) udTable.EsTablaEquivalente(t)) Is Nothing)

        Return toReturn.Concat(res).ToList

    End Function

    <Extension> Function CentralTables(item As IBusinessItem) As List(Of ITable)

        Dim exp = item?.Definition
        ' An item with no definition has no central tables.
        If exp Is Nothing Then Return New List(Of ITable)
        Dim intraIndicators = exp.IntraIndicadores.EmptyIfNull.ToList
        ' Intra-indicators, when present, determine the central tables, and their roots are
        ' combined and deduplicated.
        If intraIndicators.Count = 0 Then
            Return exp.TablesUsed.RootTables
        Else
            Return intraIndicators.SelectMany(Function(i) i.TablesUsed.RootTables).Distinct.ToList
        End If

    End Function

    <Extension> Private Function RootTables(tables As IEnumerable(Of ITable)) As List(Of ITable)

        Dim toReturn = tables.EmptyIfNull.Distinct.ToList

        ' A root is a table that no other table in the set has a path to. For example, with A
        ' having a path to B, only A is returned.
        Return toReturn.Where(Function(t) Not toReturn.Any(Function(other) other IsNot t AndAlso other.ExistsPathTo(t))).ToList

    End Function

    <Extension()> Function IsCompatibleWith(item As ICommonBusinessItem, centralTable As ITable) As Boolean
        ' The item fits a central table only if that table reaches every table the item uses.
        Return centralTable.ExistsPathToAll(item.AllTablesUsed)
    End Function

    <Extension()> Function AllExpressionsButDefinition(item As ICommonBusinessItem) As IEnumerable(Of IExpression)
        ' SkipNulls removes the expressions that are not set.
        Return {item.GeographyIdFieldLinkToMapAttribute,
            item.GeographyLatitudeField,
            item.GeographyLongitudeField,
            item.Hyperlink,
            item.LovOrderBy,
            item.LovPredicate, item.IdColumn, item.IdParentColumn}.SkipNulls
    End Function

    <Extension> Function ItemPath(item As IBusinessItem) As String
        Dim toReturn = item.Name
        Dim cat = item.Catalog

        ' Walks up through FindParentOf, prepending each ancestor. For example, "Sales" inside
        ' "Finance" inside "Reports" gives "Reports - Finance - Sales".
        Dim parent As IBusinessItem = cat.Items.FindParentOf(item)
        While parent IsNot Nothing
            toReturn = $"{parent.Name} - {toReturn}"
            parent = cat.Items.FindParentOf(parent)
        End While

        Return toReturn
    End Function

    <Extension>
    Public Function BusinessItemType(item As ICommonBusinessItem) As String
        ' Checks run in a fixed order, so a folder is reported as a folder before any other flag
        ' is considered. Anything that is not a folder, indicator or filter is reported as a
        ' dimension.
        If item.EsCarpeta Then Return "Folder"
        If item.EsIndicador Then Return "Indicator"
        If item.EsFiltro Then Return "Filter"
        Return "Dimension"
    End Function
    ''' <summary>
    ''' It returns all the business items in an ICommonBusinessItem arbol using a generator.
    ''' This method do not returns cyclic distinct data items.
    ''' </summary>
    ''' <param name="businessItem"></param>
    ''' <returns></returns>
    <Extension> Iterator Function AllBusinessItems(businessItem As IBusinessItem) As IEnumerable(Of ICommonBusinessItem)

        ' The traversal is lazy, pre-order and depth-first, and the item itself always comes
        ' first.
        Yield businessItem

        If businessItem.Items IsNot Nothing Then
            For Each p In businessItem.Items
                For Each item In AllBusinessItems(p)
                    Yield item
                Next
            Next

        End If

    End Function
    ''' <summary>
    ''' It returns all the parents of businessItem
    ''' </summary>
    ''' <param name="bi"></param>
    ''' <returns></returns>
    <Extension> Iterator Function AllParents(bi As ICommonBusinessItem) As IEnumerable(Of ICommonBusinessItem)
        ' Each step searches all catalog items for one whose Items contains the current item. The
        ' nearest parent is yielded first, and the walk continues up to the root.
        Dim items = DirectCast(bi.Catalog, IContainer(Of IBusinessItem)).AllItems
        Dim parent = items.FirstOrDefault(Function(item) item.Items.EmptyIfNull.Contains(bi))

        While parent IsNot Nothing
            Yield CType(parent, ICommonBusinessItem)
            ' Reassigning bi makes the next lookup find the parent of the parent, which the lambda
            ' captures.
            bi = parent
            parent = items.FirstOrDefault(Function(item) item.Items.EmptyIfNull.Contains(bi))

        End While

    End Function
End Module
