Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Text.Json
Imports Sydadex.Sql

''' <inheritdoc/>
''' <param name="Location">Localización del Json. Puede ser el fichero json o una petición REST que devuelva un json.</param>
''' <param name="IsNDJSON">Pon esto a <c>true</c> sii el origen es un fichero en el que cada línea es un documento JSON independiente. Si el origen es una url, entonces este parámetro es irrelevante.</param>
''' <param name="AdditionalColumns">Cuando se devuelve un array de objetos, puede que cada objeto no contenga todas las columnas que tenemos en la vista de crono, por ejemplo la fecha. En ese caso esta propiedad sirve para añadir una o más columnas de la Vista de Crono al resultado antes de devolver la tabla. Puede ser una en cuyo caso le pondremos el nombre de la columna.</param>
''' <param name="HttpHeader">Cabeceras HTTP separadas por \n que se pueden pasar en el get. Ej:
'''     Authorization: Basic Base64Token
'''     key: value
''' </param>
''' <param name="IgnoreHttpStatusCodes">Códigos de estado HTTP que se ignoran cuando la respuesta no contiene datos.</param>
''' <param name="Columns">Expresiones JSONPath separadas por <c>;</c> que especifican qué columnas extraer de la respuesta JSON. El JSONPath de cada expresión debe ser relativo al valor indicado en <paramref name="Path"/>. Si se omite, se incluyen todas las columnas.</param>
<Name("Crono$Json")>
Public Class JsonCronoView
    Inherits DataTableWithDataPropertySydadexView
    Implements EtlCronoView

    Public Const ViewName = "crono.json"
    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    Public Sub New()

    End Sub

    ''' <re-sharper>Used by ExtensionesDeDataTable.[Cast]</re-sharper>
    Public Sub New(original As JsonCronoView, row As DataRow)
        ' Each property takes the row's value when the row has that column, otherwise the
        ' original's, so one view can be cloned per source row.
        Location = row.GetValueIfExistsColumn("Location", original.Location)
        HttpHeader = row.GetValueIfExistsColumn("HttpHeader", original.HttpHeader)
        QueryString = row.GetValueIfExistsColumn("QueryString", original.QueryString)
        Path = row.GetValueIfExistsColumn("Path", original.Path)
        FormData = row.GetValueIfExistsColumn("FormData", original.FormData)
        Columns = row.GetValueIfExistsColumn("Columns", original.Columns)
        PaginationParameter = row.GetValueIfExistsColumn("PaginationParameter", original.PaginationParameter)
        ' PaginationStep is read as text and converted with CInt, so a non-numeric value in
        ' the row throws here.
        PaginationStep = CInt(row.GetValueIfExistsColumn(Of String)("PaginationStep", CStr(original.PaginationStep)))
        AdditionalColumns = row.GetValueIfExistsColumn("AdditionalColumns", original.AdditionalColumns)
        IsNDJSON = row.GetValueIfExistsColumn("IsNDJSON", original.IsNDJSON)
        IgnoreHttpStatusCodes = row.GetValueIfExistsColumn("IgnoreHttpStatusCodes", original.IgnoreHttpStatusCodes)
        Method = row.GetValueIfExistsColumn("Method", original.Method)
        Body = row.GetValueIfExistsColumn("Body", original.Body)
        ContentType = row.GetValueIfExistsColumn("ContentType", original.ContentType)
        ParallelExecution = row.GetValueIfExistsColumn("ParallelExecution", original.ParallelExecution)
        MaxDegreeOfParallelism = row.GetValueIfExistsColumn("MaxDegreeOfParallelism", original.MaxDegreeOfParallelism)
        ' A RowCode column is rejected rather than ignored. The check runs only after the
        ' other properties have been copied.
        If row.Table.GetColumnByName("RowCode") IsNot Nothing Then
            Throw New CronoException("La propiedad RowCode es obsoleta. En su lugar se debe usar AdditionalColumns.")
        End If
        ' IndividualTable reads AdditionalColumns values from this row. The parameterless
        ' constructor leaves it Nothing, so AdditionalColumns has no effect then.
        SourceRow = row
    End Sub

    Public Property Location As String

    Public Property IsNDJSON As Boolean = False

    Public Property HttpHeader As String

    Public Property FormData As String

    Public Property QueryString As String

    Public Property PaginationParameter As String

    Public Property PaginationStep As Integer = 1

    Public Property Path As String

    Public Property Columns As String

    Public Property Method As HttpMethod = HttpMethod.Get

    Public Property ContentType As MimeType = MimeType.JSON

    Public Property Body As String

    Public Property AdditionalColumns As String

    Public Property IgnoreHttpStatusCodes As List(Of Int32)

    <Obsolete("Se ha substituído por AdditionalColumns")>
    Public Property RowCode As String

    Private ReadOnly SourceRow As DataRow

    Public Overrides ReadOnly Property EmptyTable As DataTable
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Throws FileNotFoundException when the replaced location resolves to nothing. For URI
    ''' locations, header, form data and query string get replacements, while Body is copied as
    ''' is.
    ''' </summary>
    Private Function BaseLocation(engine As ISharedContext) As FileLocation
        Dim localizator = Location.ApplyReplacements(engine)
        Dim result = localizator.ToFileLocation(engine)
        If result Is Nothing Then
            Throw New FileNotFoundException(String.Format(Language.Literals.FileNotFoundParameter, localizator.Quoted))
        End If
        Dim uriResult As UriLocation = result.TryCast(Of UriLocation)()
        If uriResult IsNot Nothing Then
            uriResult.ContentType = Me.ContentType
            uriResult.Body = Me.Body
            uriResult.Method = Me.Method
            If Me.HttpHeader IsNot Nothing Then
                uriResult.HttpHeader = Me.HttpHeader.ApplyReplacements(engine)
            End If
            If Me.FormData IsNot Nothing Then
                uriResult.FormData = Me.FormData.ApplyReplacements(engine)
            End If
            If Me.QueryString IsNot Nothing Then
                uriResult.QueryString = Me.QueryString.ApplyReplacements(engine)
            End If
        End If
        Return result
    End Function

    Private Function ReadText(item As FileLocation) As String
        Dim str As String
        Try
            str = item.ReadAllText()
        Catch ex As CronoWebException
            ' A web error with no response counts as status 500, so listing 500 in
            ' IgnoreHttpStatusCodes also hides requests that got no response.
            Dim status As Integer = CInt((ex.Response?.StatusCode).IfIsNull(New Nullable(Of HttpStatusCode)(System.Net.HttpStatusCode.InternalServerError)).Value)
            ' A null list ignores no status. For example, with {404} a 404 returns Nothing and
            ' that location is skipped.
            If EmptyIfNull(Me.IgnoreHttpStatusCodes).Contains(status) Then
                Return Nothing
            End If
            Throw
        End Try
        Return str
    End Function

    Public Overrides Function IndividualTable(context As TranspileContext) As DataTable
        Dim engine = context?.EngineContext
        ' Fails before any request when Location is null or empty.
        If Me.Location.NullIfEmpty Is Nothing Then
            Throw New NullReferenceException(NameOf(Location))
        End If
        ' ToList reads every page before the table is built.
        Dim items = Me.Elements(engine).ToList()
        ' With Columns null, no paths are passed, so all columns are kept.
        Dim columnPaths = Me.Columns?.Split(";").TrimAllWhitespace()
        Dim result = items.ToDataTable(Me.Path, columnPaths)
        If Me.AdditionalColumns IsNot Nothing AndAlso Me.SourceRow IsNot Nothing Then
            Dim additionalColumnNames = Me.AdditionalColumns.Split(";")
            ' Each added column is moved to ordinal 0, so going in reverse keeps the listed
            ' order. For "A;B", B goes to 0 and then A goes to 0, giving A, B, ...
            For Each additionalColumn In additionalColumnNames.Reverse()
                ' Names are not trimmed, and names missing from the source row are skipped
                ' silently.
                Dim col = Me.SourceRow.Table.GetColumnByName(additionalColumn)
                If col IsNot Nothing Then
                    Dim newColumn = New DataColumn(col.ColumnName, col.DataType)
                    ' A name already present in the result makes DataTable throw
                    ' DuplicateNameException.
                    result.Columns.Add(newColumn)
                    newColumn.SetOrdinal(0)
                    For Each row In result.DataRows()
                        row(additionalColumn) = Me.SourceRow(col)
                    Next
                End If
            Next
        End If
        Return result
    End Function

    ''' <summary>
    ''' The base location always comes first. Later pages follow only for a URI with
    ''' PaginationParameter set.
    ''' </summary>
    Friend Iterator Function Locations(Optional engine As ISharedContext = Nothing) As IEnumerable(Of FileLocation)
        Dim baseLocalizator = Me.BaseLocation(engine)
        Yield baseLocalizator
        If Not TypeOf baseLocalizator Is UriLocation OrElse Me.PaginationParameter Is Nothing Then
            Exit Function
        End If
        Dim q = DirectCast(baseLocalizator, UriLocation).Uri
        Dim pagedQueryString = Me.QueryString.ApplyReplacements(engine)
        ' The start page comes from the URI query, defaulting to 0. A value in QueryString
        ' overrides it and is removed, because each page adds its own.
        Dim i = q.GetQueryParameter(Of Integer)(Me.PaginationParameter, 0)
        If pagedQueryString.CssYamlToValues().ContainsKey(Me.PaginationParameter) Then
            i = pagedQueryString.CssYamlToValues().GetValue(Me.PaginationParameter).ToInteger()
            pagedQueryString = pagedQueryString.CssYamlRemoveKey(Me.PaginationParameter)
        End If
        Dim limit As Integer = 0
        Do
            ' The step is added before the first paged request, so the base location serves as
            ' the first page. With start 0 and step 1, the base is followed by pages 1, 2,
            ' 3...
            i += Me.PaginationStep
            q.AddQuery(PaginationParameter, i)
            Yield New UriLocation(q) With {
                .HttpHeader = Me.HttpHeader.ApplyReplacements(engine),
                .FormData = Me.FormData.ApplyReplacements(engine),
                .QueryString = pagedQueryString.CssYamlAddValue(Me.PaginationParameter, i),
                .Method = Me.Method,
                .Body = Me.Body,
                .ContentType = Me.ContentType
            }
            ' limit runs from 0 to 100 inclusive, giving at most 101 extra pages (102
            ' locations).
            limit += 1
        Loop While limit <= 100
    End Function

    ''' <summary>
    ''' Lazy: a location is requested only when its element is consumed.
    ''' </summary>
    Friend Iterator Function Elements(engine As ISharedContext) As IEnumerable(Of JsonElement)
        Dim logger = engine.Logger
        For Each item In Me.Locations(engine)
            Dim message = New ContentLogMessage(String.Format(Language.Literals.ReadingParameter, item.Localizator)) With {.Source = item}
            logger?.WriteLine(message)
            Dim contentJson = Me.ReadText(item)
            ' An ignored HTTP status skips this page but does not stop paging.
            If contentJson Is Nothing Then
                Continue For
            End If
            If Me.IsNDJSON Then
                ' Blank lines are dropped and the rest are joined into one JSON array. This
                ' applies to URLs too.
                contentJson = $"[{Lines(contentJson).SkipEmpties().JoinCommaLines()}]"
            End If
            message.SetContent(contentJson, MimeType.JSON)
            Dim json = contentJson.ToJsonElement
            ' A null document skips the page without ending paging.
            If json.IsValueKindNull() Then Continue For
            Yield json
            ' Without Path only the first document is returned. With Path, paging stops at the
            ' first page whose path yields nothing.
            If Me.Path Is Nothing Then
                Exit For
            End If
            If json.JsonPath(Me.Path).IsNullOrEmpty() Then
                Exit For
            End If
        Next
    End Function

End Class
