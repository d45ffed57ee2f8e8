Imports Sydadex.Sql
Imports System.IO
Imports System.Text
Imports System.Runtime.CompilerServices


Public Module ExtensionesDeIBusinessItem


    Private ReadOnly AllLanguages As IEnumerable(Of Languages) = [Enum].GetValues(GetType(Languages)).ToList(Of Languages)()

#Region "Idioma"


    ''' BIEN Devuelve el idioma por defecto del objeto porque parece
    <Extension> Public Function DefaultLanguage(objeto As ICommonBusinessItem) As Languages
        ' A catalog that is Nothing falls back to Languages.SystemLanguage.
        Return (DirectCast(objeto.Catalog, ICommonCatalog)?.DefaultLanguage).IfIsNull(Languages.SystemLanguage)
    End Function

    ''' Devuelve el Name traducido correspondiente al idioma de visualizacion
    ''' actual. El catálogo debe estar implementando ICommonCatalog para tener
    ''' control del idioma de visualizacion actual. Si no está implementada 
    ''' ICommonCatalog entonces se obtiene el idioma por defecto del objeto, 
    ''' aunque en realidad esto no debería de ocurrir nunca.
    <Extension> Public Function CurrentLocalizedName(objeto As ICommonBusinessItem) As String
        Dim catalogo = objeto?.Catalog?.Cast(Of ICommonCatalog)()
        ' Without a catalog the untranslated Name is returned.
        If catalogo Is Nothing Then
            Return objeto.Name
        Else
            Return objeto.NameLocalized(catalogo.GetSelectedLanguage)
        End If
    End Function

    ''' BIEN Devuelve el nombre traducido correcpondiente al idioma Lang
    ''' Si no hay traduccion definida para el idioma devuelve Name
    <Extension> Public Function NameLocalized(objeto As ICommonBusinessItem, lang As Languages) As String
        Dim translation = objeto.Translations?.GetTranslationIn(lang)?.Translate
        Dim traduccion = translation
        ' An empty or missing translation also falls back to Name.
        If traduccion.IsNullOrEmpty() Then
            Return objeto.Name
        Else
            Return traduccion
        End If
    End Function


    ''' Devuelve los idiomas en lso que tiene descripción traducida el objeto
    <Extension> Public Function LocalizedLanguages(objeto As ICommonBusinessItem) As IEnumerable(Of Languages)
        ' Translations Nothing gives an empty list.
        Return objeto.Translations.EmptyIfNull.Select(Function(t) t.Language).ToList
    End Function


    <Extension> Public Function Translation(item As ICommonBusinessItem, lang As Languages) As ITranslation
        Dim translations = item.Translations
        ' Returns Nothing when the item has no translations at all.
        If translations Is Nothing Then
            Return Nothing
        End If
        Return translations.GetTranslationIn(lang)
    End Function

    <Extension> Public Function ExistLocalizedNameIn(objeto As ICommonBusinessItem, lang As Languages) As Boolean
        Return objeto.LocalizedLanguages.Contains(lang)
    End Function

#End Region

#Region "Valores del elemento"


    Friend DiccionarioDeTipos As New Dictionary(Of String, Type)

    <Extension> Public Function GetDataType(objeto As ICommonBusinessItem) As Type
        ' An explicitly set DataType always wins and skips the schema query.
        If objeto.DataType IsNot Nothing Then
            Return objeto.DataType
        Else
            Try
                Dim sql = objeto.QueryLov
                ' The type cache is keyed by the Lov SQL text, so items with identical queries
                ' share one entry.
                If DiccionarioDeTipos.ContainsKey(sql) Then
                    Return DiccionarioDeTipos(sql)
                End If
                Dim schema = objeto.Catalog.Cast(Of ICommonCatalog).GetSchema(sql)
                DiccionarioDeTipos.Add(sql, schema.Columns(SpecialColumnNames.Item.DescriptionAttribute).DataType)
                Return schema.Columns(0).DataType
            Catch
                Return GetType(Object)
            End Try
        End If
    End Function

    ''' Devuelve Verdadero cuando puede ser interesanta la configuracion del tipo
    ''' de datos. Es lo contraio a los items que son carpetas que no necesita,
    ''' o los que no necesitan tenerlo configurado porque ya van bien.
    <Extension> Public Function IsDataTypeMissing(bi As ICommonBusinessItem) As Boolean
        ' Folders and filters never report a missing type.
        Return (Not bi.EsCarpeta) AndAlso (Not bi.EsFiltro) AndAlso (bi.DataType Is Nothing)
    End Function

    ''' BIEN Devuelve verdadero cuando el objeto tiene lista de valores activada
    <Extension> Public Function HasListOfValues(bi As ICommonBusinessItem) As Boolean
        If bi.EsDimension Then
            ' LovEnabled Nothing counts as enabled. Non-dimensions always return False.
            Return If(bi.LovEnabled, True)
        Else
            Return False
        End If
    End Function

    ''' BIEN Devuelve la expresión de ordenación de la lista de valores del objeto
    <Extension> Public Function OrderByListaValores(objeto As ICommonBusinessItem) As IExpression
        Return objeto.LovOrderBy
    End Function

    ''' Ejecuta ListOfValues devolviendo una lista vacía si se produce una excepción.
    <Extension> Public Function TryListOfValues(objeto As ICommonBusinessItem) As List(Of Object)
        ' A Nothing item or any exception gives a new empty list on each call.
        If objeto Is Nothing Then
            Return New List(Of Object)
        End If
        Try
            Return objeto.ListOfValues
        Catch ex As Exception
            Return New List(Of Object)
        End Try
    End Function
#End Region

#Region "Jerarquias"

    ''' BIEN Se considera que un indicador que permite la deinición de jerarquía si tiene una o más columnas de identificador
    <Extension>
    Public Function IsHierarchicalDimension(obj As ICommonBusinessItem) As Boolean
        ' Both IdColumn and IdParentColumn must be set, not just one.
        If obj.EsDimension AndAlso (obj.IdColumn IsNot Nothing) AndAlso (obj.IdParentColumn IsNot Nothing) Then
            Return True
        End If
        Return False
    End Function

#End Region

#Region "Identificadores únicos de columnas"

    ''' BIEN Este identifiacdor puede servir para definir alias de columnas únicos que no
    ''' tengan alias duplicados.
    <Extension> Public Function IdColumnAlias(obj As ICommonBusinessItem) As String
        ' The Guid keeps aliases distinct for items sharing a Name.
        Return $"id {obj.Name} {obj.Guid}"
    End Function

#End Region
#Region "Valores de Lov"

    ''' BIEN DataTable de Lov de un indicador
    ''' Se almacena en un diccionario con key definido por el comando sql de obtención
    ''' Las key solo difieren si cambia la consulta Lov
    <Extension> Public Function GetLovDataTable(obj As ICommonBusinessItem) As DataTable
        Dim key = obj.QueryLov
        ' The key is the generated Lov SQL text, so the query only runs when that exact text is
        ' missing. Changing the definition, order, id columns or predicate yields a new key, and
        ' the entry under the old text stays until forgotten.
        Return DicLovDatatables.GetOrAdd(key, Function() obj.Catalog.Cast(Of ICommonCatalog).ExecuteSelect(obj.QueryLov))
    End Function

    ''' BIEN Jerarquia que representa la Lov de un indicador
    ''' Se almacena en un diccionario con key definido por el comando sql de obtención
    ''' Las key solo difieren si cambia la consulta Lov
    <Extension> Public Function Hierarchy(obj As ICommonBusinessItem) As Hierarchy
        If obj.IsHierarchicalDimension = False Then
            Return Nothing
        End If
        Dim key = obj.QueryLov
        ' The hierarchy uses the same key as the Lov table. Non-hierarchical items return Nothing
        ' before the cache is touched.
        Return DicHierarchies.GetOrAdd(key, Function() New Hierarchy(obj))
    End Function

    Private DicLovDatatables As New Dictionary(Of String, DataTable)
    Private DicHierarchies As New Dictionary(Of String, Hierarchy)

    ''' BIEN Olvida todas las consultas precargadas de las Listas de valores
    Public Sub ForgetAllListOfValues()
        ' Both caches share the same keys and are cleared together so a hierarchy never outlives
        ' its table.
        DicLovDatatables.Clear()
        DicHierarchies.Clear()
    End Sub

    ''' BIEN Olvida la lov memorizada en los diccionarios global  DicLovDatatables
    <Extension>
    Public Sub ForgetListOfValues(obj As ICommonBusinessItem)
        ' The key is rebuilt from the current query text, so only the entry for that text is
        ' removed from both caches.
        Dim key = obj.QueryLov
        DicLovDatatables.RemoveIfExists(key)
        DicHierarchies.RemoveIfExists(key)
    End Sub

    ''' Consulta la base de datos y devuelve el resltado de los valores de agrupación
    ''' de un bi de esta coleccion. Esta consulta se conoce como lista de valores o lov
    <Extension> Public Function ListOfValues(objeto As ICommonBusinessItem) As List(Of Object)
        ' Distinct descriptions come from the cached table, so repeated calls do not rerun the
        ' query.
        Return objeto.GetLovDataTable.DistinctValues(SpecialColumnNames.Item.DescriptionAttribute)
    End Function

#End Region

#Region "Lista de valores"

    ''' BIEN Devuelve verdadero si un bi puede mostra datos al desplegar si lista de valores
    ''' Siempre es falso para carpetas y filros. Otros casos es verdadero si no se ha desavilitado
    ''' lista de valores
    <Extension> Public Function HasListOfValue(objeto As ICommonBusinessItem) As Boolean
        ' Unlike HasListOfValues, this does not require a dimension. `Or` evaluates both checks,
        ' and LovEnabled Nothing counts as enabled.
        If objeto.EsCarpeta Or objeto.EsFiltro Then
            Return False
        Else
            Return objeto.LovEnabled.IsNull OrElse objeto.LovEnabled
        End If
    End Function

    ''' BIEN Devuelve comando sql de obtención de la lista de valores De un objeto
    <Extension> Public Function QueryLov(objeto As ICommonBusinessItem) As String

        Dim sql As New StringBuilder
        ' "1" sorts by the description column. It only becomes "2" when an order expression is
        ' added as the second select column.
        Dim Order = "1"

        sql.AppendLine("SELECT")

        Dim columnsOfQueryLov As New List(Of String) From {
                        $"{objeto.Definition.RenreVo} AS [{SpecialColumnNames.Item.DescriptionAttribute}]"}

        If objeto.OrderByListaValores IsNot Nothing Then
            Order = "2"
            columnsOfQueryLov.Add($"min({objeto.OrderByListaValores.RenreVo}) AS [{SpecialColumnNames.Order.DescriptionAttribute}]")
        End If

        If objeto.IdColumn IsNot Nothing Then
            columnsOfQueryLov.Add($"{objeto.IdColumn.RenreVo} AS [{SpecialColumnNames.Id.DescriptionAttribute}]")
        End If

        If objeto.IdParentColumn IsNot Nothing Then
            columnsOfQueryLov.Add($"{objeto.IdParentColumn.RenreVo} AS [{SpecialColumnNames.IdParent.DescriptionAttribute}]")
        End If

        sql.AppendLine(columnsOfQueryLov.JoinCommaLines.Tabulado)
        sql.AppendLine($"FROM DATABASE {objeto.Catalog.Name.EncorchetaSiToca} {objeto.LovPredicateRenreVo} ")
        ' The ordinal refers to a select-list position. The description is column 1, and the
        ' aggregated order expression is added second so it sits at column 2. It must stay before
        ' the id columns. Trim drops the trailing space when the order mode renders empty.
        sql.AppendLine($"ORDER BY {Order} {objeto.LovOrderMode.RenreVo}".Trim())

        Return sql.ToString
    End Function

    <Extension> Private Function LovPredicateRenreVo(bi As ICommonBusinessItem) As String
        ' No predicate adds nothing after the FROM clause.
        If bi.LovPredicate Is Nothing Then
            Return String.Empty
        Else
            Return $"WHERE {bi.LovPredicate.RenreVo}"
        End If
    End Function

#End Region

    Friend ReadOnly DiccionarioDeCoordenadas As New Dictionary(Of String, IEnumerable(Of Coordinate))

    <Extension> Public Function ListadoDeCoordenadas(objeto As ICommonBusinessItem) As IEnumerable(Of Coordinate)
        Return ListadoDeCoordenadas(objeto, False)
    End Function

    <Extension> Public Function ListadoDeCoordenadas(objeto As ICommonBusinessItem, sobrescribir As Boolean) As IEnumerable(Of Coordinate)
        If objeto.AreGeographyFieldsConfigured Then
            Dim query = objeto.QueryForCoordinates
            ' `Or` evaluates both sides. Sobrescribir forces a fresh query and replaces the cached
            ' list for the same query text.
            If sobrescribir Or (Not DiccionarioDeCoordenadas.ContainsKey(query)) Then
                ' Rows without a Name are dropped. Bubble maps also need both latitude and
                ' longitude, and shape maps need a MapId.
                Dim listado = objeto.Catalog.Cast(Of ICommonCatalog).ExecuteSelect(query) _
                                        .Rows _
                                        .Cast(Of Object) _
                                        .Select(Function(r) DirectCast(r, DataRow)) _
                                        .Where(Function(r) r("Name") IsNot DBNull.Value) _
                                        .Where(Function(r) (Not objeto.IsBubleMapConfigured) OrElse ((r("Latitude") IsNot DBNull.Value) AndAlso (r("Longitude") IsNot DBNull.Value))) _
                                        .Where(Function(r) (Not objeto.IsShapeMapConfigured) OrElse (r("MapId") IsNot DBNull.Value)) _
                                        .Select(Function(r) New Coordinate(r)) _
                                        .ToList
                DiccionarioDeCoordenadas(query) = listado
                Return listado
            Else
                Return DiccionarioDeCoordenadas(query)
            End If
        End If
        ' The result is Nothing, not an empty list, when no geography fields are configured.
        Return Nothing
    End Function

    <Extension> Public Function QueryForCoordinates(bi As ICommonBusinessItem) As String

        Dim texto As New StringBuilder
        ' A missing expression is emitted as NULL so the select always has the four columns that
        ' Coordinate reads.
        Dim formatea = Function(exp As IExpression) If(exp Is Nothing, "NULL", exp.RenreVo)
        'Sincronizar las propiedades del select con las propiedaes de coordenada
        texto.AppendLine($"Select {bi.Definition.RenreVo} As {NameOf(Coordinate.Name)},")
        ' These aliases come from NameOf on Coordinate, but the filters in ListadoDeCoordenadas
        ' use the literal strings "Name", "MapId", "Latitude" and "Longitude". Renaming a
        ' Coordinate property requires changing both.
        texto.AppendLine($"{formatea(bi.GeographyIdFieldLinkToMapAttribute)} As {NameOf(Coordinate.MapId)},")
        texto.AppendLine($"{formatea(bi.GeographyLatitudeField)} As {NameOf(Coordinate.Latitude)},")
        texto.AppendLine($"{formatea(bi.GeographyLongitudeField)} As {NameOf(Coordinate.Longitude)}")
        texto.AppendLine($"FROM DATABASE {bi.Catalog.Name.EncorchetaSiToca}")

        Return texto.ToString

    End Function

    <Extension> Public Function AreGeographyFieldsConfigured(bi As ICommonBusinessItem) As Boolean
        ' A shape map alone is enough. A bubble map also needs IsGeographyDimension.
        Return (bi.IsGeographyDimension AndAlso bi.IsBubleMapConfigured) OrElse bi.IsShapeMapConfigured
    End Function

    <Extension> Public Function IsBubleMapConfigured(bi As ICommonBusinessItem) As Boolean
        Return (bi.GeographyLatitudeField IsNot Nothing) AndAlso (bi.GeographyLongitudeField IsNot Nothing)
    End Function

    <Extension> Public Function IsShapeMapConfigured(bi As ICommonBusinessItem) As Boolean
        Return bi.MapAttribute.NotIsNullOrEmpty AndAlso bi.GeographyIdFieldLinkToMapAttribute IsNot Nothing
    End Function

#Region "Formato de valores"

    <Extension> Public Function DisplayFormat(obj As ICommonBusinessItem, engine As EngineContext) As String
        If obj Is Nothing Then
            Return Nothing
        ElseIf Not obj.Format.IsNullOrEmpty Then
            Return obj.Format.DisplayFormat
        ElseIf obj.Name.Contains("€") Then
            Return "C2"
        ElseIf obj.Name.Contains("%") Then
            Return "P1"
        ElseIf obj.DataType IsNot Nothing Then
            Return obj.DataType.DefaultStringFormat
        ElseIf obj.Definition.IsVariableName(engine) Then
            Return obj.Definition.VariableExpression(engine).DefaultStringFormat(engine)
        ElseIf obj.EsIndicador Then
            Return "N0"
        Else
            Return obj.Definition.DefaultStringFormat(engine)
        End If
    End Function

#End Region

#Region "Busquedas"

    ''' BIEN Devuelve el object de una colección con idnetificador dado
    ''' Se lazan excepciones si hay más de una coincidencia
    <Extension> Public Function FindItemByIdentifier(objs As IEnumerable(Of IBusinessItem), identificador As String) As ICommonBusinessItem
        ' Returns the first item whose Guid or Name matches, and Nothing when none does.
        Return objs.FirstOrDefault(Function(o) (o.Guid = identificador) OrElse (o.Name.EsIgualA(identificador)))
    End Function

#End Region

#Region "Tool Tips"

    ''' Devuelve el descripción y definición insotrada si existe
    <Extension> Public Function ToolTipAdvanced(bi As ICommonBusinessItem) As String
        ' Definition may be Nothing. A result that is empty after trimming becomes Nothing.
        Dim texto = String.Join(vbCrLf & vbCrLf, {bi.Description, bi.Definition?.RenreVo()}).TrimAllWhitespace
        If texto.Length <= 0 Then
            Return Nothing
        Else
            Return texto
        End If

    End Function

    ''' BIEN Si CotrolKeyDown devuelve ToolTipAdvanced de lo contrario devuelve la descripción del
    <Extension> Public Function GetToolTip(bi As ICommonBusinessItem) As String
        If Device.IsControlKeyDown Then
            Return bi.ToolTipAdvanced
        Else
            Return bi.Description
        End If
    End Function

#End Region


#Region "Formateo de valores"

    ''' BIEN Formatea un valor value usando los formatos definidos en obj
    ''' El formato personalizado tiene más prioridad que
    <Extension> Public Function FormatValue(obj As ICommonBusinessItem, value As Object) As String
        ' DBNull and the SelectAll sentinel are matched by reference before any format is applied.
        If value Is DBNull.Value Then
            Return "NULL"
        ElseIf value Is SelectAll.Value Then
            Return Language.Literals.All
        ElseIf obj IsNot Nothing Then
            Dim format = obj.DisplayFormat(Nothing)
            ' The format is inserted into a composite format item. For example, "N0" becomes
            ' "{0:N0}".
            Return String.Format($"{{0:{format}}}", value)
        Else
            Return value?.ToString
        End If
    End Function

#End Region

#Region "Recuperar Sql"

    ''' Devuelve el Sql con Guids de un biem
    <Extension> Public Function SQLConGuids(obj As ICommonBusinessItem) As String
        Return obj.Definition.RenreVoWithGuids
    End Function

    <Extension> Public Function IncluyeAlgunObjetoDe(obj As ICommonBusinessItem, buscados As IEnumerable(Of ICommonBusinessItem)) As Object
        ' Descendants are searched depth-first before the item itself. The Boolean is returned
        ' boxed as Object, hence the CBool on each recursive result.
        For Each item In obj.Items.EmptyIfNull()
            Dim hijo As ICommonBusinessItem = item
            If CBool(hijo.IncluyeAlgunObjetoDe(buscados)) Then
                Return True
            End If
        Next
        Return buscados.Contains(obj)
    End Function

#End Region

    <Extension> Public Function IsType(Of T)(obj As Object) As Boolean
        ' Nothing is never of any type.
        If obj Is Nothing Then
            Return False
        Else
            Return obj.GetType().IsType(Of T)()
        End If
    End Function

#Region "Documentación"

    <Extension> Public Function HasValidUrlDocumentation(item As ICommonBusinessItem) As Boolean
        Return item.UrlDocumentation.IsValidAbsoluteUri
    End Function

    <Extension> Public Sub OpenItemDocumentation(item As ICommonBusinessItem)
        If item.HasValidUrlDocumentation Then
            ' A non-empty URL that is not a valid absolute URI shows a message and never falls
            ' through to generating a file.
            item.UrlDocumentation.ProcessStart
        ElseIf item.UrlDocumentation.IsNotNullOrEmpty Then
            UserInteraction.Box(String.Format(Language.Literals.UrlIncorrectFormatParameterBetweenQuotes, item.UrlDocumentation))
        Else
            Dim archivo = item.GenerateBusinessItemDocumentationFile
            If archivo IsNot Nothing Then
                archivo.Start()
            Else
                UserInteraction.Box(String.Format(Language.Literals.TheBusinessItemParameterBetweenQuotesIsNotDocumented, item.Name))
            End If
        End If

    End Sub

    ''' BIEN Genera el archvio de documentación del item y lo devuelve
    ''' Documenta el propio incidcador
    <Extension> Public Function GenerateBusinessItemDocumentationFile(item As ICommonBusinessItem) As IO.FileInfo

        Dim documentation = CStr(Nothing)

        ' Obtiene las descripciones del icono
        If item.HasDocumentationFileNow Then
            documentation = item.DocumentationLocation.ReadAllText
        ElseIf item.IsDocumented Then
            documentation = item.ReadDocumentationOrDefault
        End If

        ' Empty documentation writes no file and returns Nothing.
        If documentation.IsNotNullOrEmpty Then
            Dim archivo = item.DocumentationFile

            item.GenerateAllDocumentationFiles

            Dim html = item.GenerateExtendedDocumentationHtml(documentation)
            archivo.WriteText(html.ToString)
            Return archivo
        Else
            Return Nothing
        End If


    End Function

    <Extension> Public Sub OpenCatalogDocumentation(item As ICommonBusinessItem)
        item.CommonCatalog.OpenCatalogDocumentation
    End Sub

    <Extension> Public Function CommonCatalog(item As ICommonBusinessItem) As ICommonCatalog
        Return DirectCast(item.Catalog, ICommonCatalog)
    End Function

#End Region

    <Extension> Public Function TranslationHash(bi As ICommonBusinessItem) As String
        Return bi.Name.TranslationHash
    End Function

    <Extension> Public Function IsHyperlink(bi As ICommonBusinessItem) As Boolean
        Return bi.Format.IsHyperlink
    End Function

    <Extension> Public Function IsImage(bi As ICommonBusinessItem) As Boolean
        Return bi.Format.IsImage
    End Function

    <Extension> Public Function IsNumeric(bi As ICommonBusinessItem) As Boolean
        Return bi.GetDataType.IsNumericType
    End Function

    <Extension> Public Function ActualAggregationFunction(bi As ICommonBusinessItem) As AggregationTypes
        If bi Is Nothing Then
            Return AggregationTypes.None
        ElseIf bi.AggregationFunction Then
            Return bi.AggregationFunction
        ElseIf bi.EsIndicador AndAlso bi.IsNumeric Then
            Return AggregationTypes.Sum
        Else
            Return AggregationTypes.None
        End If
    End Function

    <Extension> Public Function DocumentationLocation(bi As ICommonBusinessItem) As IFileLocation
        Return bi.CommonCatalog.DocumentationFileOf(bi)
    End Function

    <Extension> Public Function HasDocumentationFileNow(bi As ICommonBusinessItem) As String
        Return bi.CommonCatalog.HasDocumentationFileNow(bi)
    End Function

    <Extension> Public Function HasDocumentationFile(bi As ICommonBusinessItem) As Boolean
        Return bi.CommonCatalog.HasDocumentationFile(bi)
    End Function

    ''' Tiene o debería de tener document ~~ Tiene url de documentación o archivo de documentación
    <Extension> Public Function ExistsDocumentation(bi As ICommonBusinessItem) As Boolean
        Return bi.HasValidUrlDocumentation OrElse bi.HasDocumentationFile
    End Function

    ''' Devuelve el propio elemento y todos sus descendientes
    <Extension> Public Iterator Function AllBusinessItems(businessItem As IBusinessItem) As IEnumerable(Of ICommonBusinessItem)
        ' Pre-order: the item itself comes first, then each child's subtree. An item with Items
        ' Nothing yields only itself.
        Yield DirectCast(businessItem, ICommonBusinessItem)
        If businessItem.Items IsNot Nothing Then
            For Each item In businessItem.Items
                For Each descendiente In item.AllBusinessItems
                    Yield descendiente
                Next
            Next
        End If
    End Function

    ''' Devuelve los padres del elemento, desde el más cercano hasta la raíz
    <Extension> Public Iterator Function AllParents(bi As ICommonBusinessItem) As IEnumerable(Of ICommonBusinessItem)
        ' Each step scans every catalog item for the one whose Items holds the current item. The
        ' cost grows with depth times catalog size, and the first matching parent is taken.
        Dim todos = bi.Catalog.AllItems
        Dim actual As ICommonBusinessItem = bi
        Do While actual IsNot Nothing
            Dim padre = todos.FirstOrDefault(Function(item) item.Items.EmptyIfNull.Contains(actual))
            If padre IsNot Nothing Then
                Yield DirectCast(padre, ICommonBusinessItem)
            End If
            ' The walk ends when no parent is found, so the root is the last item yielded.
            actual = DirectCast(padre, ICommonBusinessItem)
        Loop
    End Function

End Module
