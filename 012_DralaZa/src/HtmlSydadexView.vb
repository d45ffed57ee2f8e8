' Loads an HTML page or file whose location may hold context placeholders, parses it as XHTML and
' turns it into a table. Without Path, the whole document becomes a single cell in a "json"
' column. With Path, rows are taken at that path and Columns selects their fields. When Data is
' set, the result comes from ConcatenateTables, and the row constructor builds copies whose
' settings come from same-named row columns or the original.
Imports System.Xml.Linq
Imports ValmeZo
Imports Sydadex.Sql

<Name("Sydadex$Html")>
Public Class HtmlSydadexView
    Inherits DataTableCronoView
    Implements IHasDataProperty
    Public Property Location As String
    Public Property QueryString As String
    Public Property Path As String
    Public Property Columns As String
    Public Property Data As IQueryStatement Implements IHasDataProperty.Data
    Public Property RowCode As String
    Public Sub New()
    End Sub
    Public Sub New(original As HtmlSydadexView, row As DataRow)
        Location = row.GetValueIfExistsColumn("Location", original.Location)
        QueryString = row.GetValueIfExistsColumn("QueryString", original.QueryString)
        Path = row.GetValueIfExistsColumn("Path", original.Path)
        Columns = row.GetValueIfExistsColumn("Columns", original.Columns)
        RowCode = row.GetValueIfExistsColumn("RowCode", original.RowCode)
    End Sub
    Public Overrides Function Table(context As ISharedContext) As DataTable
        If Me.Data IsNot Nothing Then
            Return Me.ConcatenateTables(context)
        End If
        If Location.NullIfEmpty Is Nothing Then Throw New NullReferenceException("Location")
        Dim xml As XDocument = Me.XmlDocument(context)
        Dim output As DataTable
        If Path Is Nothing Then
            output = xml.ToXml.ToSingleCellDataTable("json")
        Else
            ' Columns is a semicolon list with whitespace trimmed from each entry, and null leaves
            ' the choice of columns to ToDataTable.
            Dim cols As IEnumerable(Of String) = If(Columns Is Nothing, Nothing, Columns.Split(";").TrimAllWhitespace)
            output = xml.ToDataTable(Path, cols)
        End If
        ' When RowCode is set, it is written into a new column on every output row.
        If RowCode IsNot Nothing Then
            Dim column As DataColumn = output.AddColumn(Of String)("RowCode")
            For Each row As DataRow In output.DataRows
                row(column) = RowCode
            Next
        End If
        Return output
    End Function
    Friend Function XmlDocument(engine As ISharedContext) As XDocument
        Dim log = engine.Logger
        Dim fl = Location.Replace(engine).ToFileLocation
        Dim uri As UriLocation = fl.TryCast(Of UriLocation)
        If uri IsNot Nothing Then
            ' The query string applies only when the location resolves to a URI, so file locations
            ' ignore it. Its replacements are applied before AddCssQuery adds it.
            If QueryString IsNot Nothing Then
                uri.Uri = uri.Uri.AddCssQuery(QueryString.ApplyReplacements(engine))
            End If
        End If
        log?.WriteLine(String.Format(Language.Literals.ReadingParameter, fl.Localizator))
        Return fl.ReadAllText.ToXHTML
    End Function
    ''' <summary>
    ''' Builds the column layout without reading the page: one string column per Columns entry,
    ''' named through JsonPath.GetColumnName, followed by RowCode. Columns must be set.
    ''' </summary>
    Public Function EmptyTable() As DataTable
        Dim table = New DataTable
        For Each column In Columns.Split(";")
            Dim name As String = JsonPath.GetColumnName(column)
            table.AddColumn(Of String)(name)
        Next
        table.AddColumn(Of String)("RowCode")
        Return table
    End Function
End Class
