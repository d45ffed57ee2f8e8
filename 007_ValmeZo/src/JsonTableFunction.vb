Imports Sydadex.Sql

''' <summary>
''' Exposed to the query engine as Crono$Json. When Data is set, rows come from ConcatenateTables
''' and Location is not read.
''' </summary>
<Name("Crono$Json")>
Public Class JsonTableFunction
    Implements ITableFunction, IHasDataProperty

    ''' <summary> Obtiene o establece la localización del archivo Json </summary>
    ''' <remarks> Puede ser una ruta javascript (url) o una ruta de archivo. </remarks>
    Public Property Location As String

    ''' <summary> Obtiene o establece un encabezado, en caso de peticiones a urls. </summary>
    Public Property HttpHeader As String

    ''' <summary> Obtiene o establece parametros que se agregan a la url como query string </summary>
    Public Property QueryString As String

    ''' <summary> Obtiene o establece el nombre de parámetro que se emplea para páginación </summary>
    Public Property PaginationParameter As String

    ''' <summary> Obtiene o establece el incremento del parámetro de paginación. </summary>
    Public Property PaginationStep As Int32 = 1

    ''' <summary> Obtiene o establece un path que indica la ubicación de la/s filas </summary>
    Public Property Path As String

    ''' <summary> Obtiene o establece una lista separada por punto y coma de columnas a extraer </summary>
    Public Property Columns As String

    Public Property Data As IQueryStatement Implements IHasDataProperty.Data
    Public Property ParallelExecution As Boolean = False Implements IHasDataProperty.ParallelExecution
    Public Property MaxDegreeOfParallelism As Integer = 10 Implements IHasDataProperty.MaxDegreeOfParallelism

    ''' <summary> Una cadena que se agrega como valor a cada fila de la función de tabla </summary>
    Public Property RowCode As String

    Public Sub New()
    End Sub

    '''<summary>
    ''' Genera una nueva instancia de la clase <see cref="JsonTableFunction"/> a partir de
    ''' un data row
    ''' </summary>
    ''' <param name="original"> Clase original,empleada como valor por defecto </param>
    ''' <param name="row"> Fila de datos que contiene los valores a asignar </param>
    Public Sub New(original As JsonTableFunction, row As DataRow)
        ' Every column missing from the row keeps the value of original, so a row only overrides
        ' what it carries.
        Me.Location = row.GetValueIfExistsColumn("Location", original.Location)
        Me.HttpHeader = row.GetValueIfExistsColumn("HttpHeader", original.HttpHeader)
        Me.QueryString = row.GetValueIfExistsColumn("QueryString", original.QueryString)
        Me.Path = row.GetValueIfExistsColumn("Path", original.Path)
        Me.Columns = row.GetValueIfExistsColumn("Columns", original.Columns)
        Me.PaginationParameter = row.GetValueIfExistsColumn("PaginationParameter", original.PaginationParameter)
        ' The default goes in as text and the result is converted back, so a non-numeric
        ' PaginationStep in the row makes CType throw.
        Me.PaginationStep = CType(row.GetValueIfExistsColumn("PaginationStep", CStr(original.PaginationStep)), Int32)
        Me.RowCode = row.GetValueIfExistsColumn("RowCode", original.RowCode)
    End Sub

    ''' <summary> Obtiene la localización base del archivo, y la extiende con datos como
    ''' pueden ser Http Headers o añadidos en las consultas en caso de que existan </summary>
    ''' <returns> Nuevo objeto FileLocation que representa la base de la consulta </returns>
    Private Function BaseLocation() As IFileLocation
        Dim result = Me.Location.ToFileLocation

        Dim UriResult = result.[TryCast](Of UriLocation)

        ' Header and query string apply only to web addresses; file paths ignore them.
        If UriResult IsNot Nothing Then
            If Me.HttpHeader IsNot Nothing Then UriResult.HttpHeader = Me.HttpHeader

            If Me.QueryString IsNot Nothing Then UriResult.Uri = UriResult.Uri.AddCssQuery(Me.QueryString)
        End If

        Return result

    End Function

    Public Function Table(context As ISharedContext) As DataTable Implements ITableFunction.Table
        If Me.Data IsNot Nothing Then
            Return Me.ConcatenateTables(context)
        End If

        ' An empty or missing Location fails here, before any read.
        If Me.Location.NullIfEmpty Is Nothing Then Throw New NullReferenceException(NameOf(Location))

        Dim jsonElements = Me.Elements(context).ToList

        Dim result As DataTable
        ' Without Path, all pages are joined into one cell named "json": scalars as their value,
        ' anything else as JSON text.
        If Me.Path Is Nothing Then
            result = jsonElements.
            Select(Function(item) New With {.Item = item, .value = CStr(item.GetScalarValueOrJsonString)}).
            Select(Function(a) a.value).
            JoinLines.
            ToSingleCellDataTable("json")
        Else
            Dim cols = Me.Columns?.Split(";").TrimAllWhitespace
            result = jsonElements.ToDataTable(Me.Path, cols)
        End If

        ' Every row gets the same RowCode, added after the rows are built.
        If Me.RowCode IsNot Nothing Then
            Dim col = result.AddColumn(Of String)("RowCode")
            For Each row In result.DataRows
                row(col) = Me.RowCode
            Next
        End If

        Return result

    End Function

    ''' <summary> Incluso en el caso de peticiones, la respuesta lista una página contenida
    ''' en un objeto json. A su vez, puede tener otras propiedadesy hacen referencia a un array
    ''' que contiene las filas que estamos buscando. Otra caracteristica muy habitual son propiedades
    ''' que contienen la url de siguiente página, para extraer todos los datos de una query.
    ''' Esta función devuelve una enumeración que recorre todos los archivos que contienen cada página
    ''' de datos que puede llegar a generar una consulta tipo json.
    ''' </summary>
    Friend Iterator Function Locations() As IEnumerable(Of IFileLocation)
        Dim locBase = Me.BaseLocation
        ' The base location is always read first, with or without pagination.
        Yield locBase

        If TypeOf locBase Is UriLocation AndAlso Me.PaginationParameter IsNot Nothing Then

            Dim baseUri = locBase.Cast(Of UriLocation).Uri

            ' Starts from the parameter's value in the base address, or 0 if it is absent.
            Dim pageParam = baseUri.GetQueryParameter(Of Int32)(Me.PaginationParameter, Nothing)
            ' 0 To 10 is inclusive, so this gives 11 extra pages and at most 12 reads. Example:
            ' page=1 with step 2 asks for 3, 5, ..., 23.
            For cont = 0 To 10
                pageParam += Me.PaginationStep
                Dim newUri = baseUri.AddQuery(Me.PaginationParameter, pageParam)
                Yield New UriLocation(newUri.AbsoluteUri) With {.HttpHeader = Me.HttpHeader}
            Next
        End If

    End Function

    ''' <summary> Devuelve una enumeración que recorre todos los objetos de tipo JsonElement que
    ''' va leyendo en páginas o archivos json </summary>
    Friend Iterator Function Elements(engine As ISharedContext) As IEnumerable(Of System.Text.Json.JsonElement)

        Dim log = engine.Logger()

        ' Lazy: a page is only read when the caller asks for the next element.
        For Each fileLocation In Me.Locations

            If log IsNot Nothing Then log.WriteLine(String.Format(Language.Literals.ReadingParameter, fileLocation.Localizator))

            Dim document = fileLocation.ReadAllText
            Dim root = document.ToJsonElement
            Yield root
            ' The page is yielded before the check, so an empty page is still returned. Reading
            ' stops only when a Path is set; without one, every page is read.
            If Me.Path IsNot Nothing AndAlso root.JsonPath(Me.Path).IsNullOrEmpty Then
                Exit For
            End If
        Next
    End Function

    Public Function EmptyTable() As DataTable
        Dim result As New DataTable
        ' Columns must be set here. Names come from JsonPath.GetColumnName, and RowCode is always
        ' added.
        For Each Columna In Me.Columns.Split(";")
            Dim ColName = JsonPath.GetColumnName(Columna)
            result.AddColumn(Of String)(ColName)
        Next
        result.AddColumn(Of String)("RowCode")
        Return result
    End Function

End Class
