' Reads an HTML document from a file or URI location and turns it into a table. XmlDocument
' resolves Location, adds the QueryString (after replacements) to URI locations, logs the read and
' parses the text as XHTML. IndividualTable then either puts the whole document into one cell or
' extracts rows at Path, and stamps RowCode on every row when it is set.
Imports System.IO
Imports System.Xml.Linq
Imports ValmeZo
Imports Sydadex.Sql

<Name("Crono$Html")>
Public Class HtmlCronoView
    Inherits DataTableWithDataPropertySydadexView
    Implements EtlCronoView

    Public Shadows Const ViewName As String = "crono.html"
    Public Shared Shadows ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier
    Public Property Location As String
    Public Property QueryString As String
    Public Property Path As String
    Public Property Columns As String
    Public Property RowCode As String

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Per-row copy: each setting comes from the row's column of the same name, falling back to the
    ''' original's value.
    ''' </summary>
    Public Sub New(original As HtmlCronoView, row As DataRow)
        Me.Location = row.GetValueIfExistsColumn(NameOf(Location), original.Location)
        Me.QueryString = row.GetValueIfExistsColumn(NameOf(QueryString), original.QueryString)
        Me.Path = row.GetValueIfExistsColumn(NameOf(Path), original.Path)
        Me.Columns = row.GetValueIfExistsColumn(NameOf(Columns), original.Columns)
        Me.RowCode = row.GetValueIfExistsColumn(NameOf(RowCode), original.RowCode)
        Me.ParallelExecution = row.GetValueIfExistsColumn(NameOf(ParallelExecution), original.ParallelExecution)
        Me.MaxDegreeOfParallelism = row.GetValueIfExistsColumn(NameOf(MaxDegreeOfParallelism), original.MaxDegreeOfParallelism)
    End Sub

    Friend Function XmlDocument(engine As ISharedContext) As XDocument
        Dim logger As Logger = engine.Logger()
        Dim fileLocation = Me.Location.ToFileLocation(engine)
        Dim uriLocation = TryCast(fileLocation, UriLocation)
        ' The query string applies only to URI locations; for other locations it is ignored.
        If uriLocation IsNot Nothing AndAlso QueryString IsNot Nothing Then
            uriLocation.Uri = uriLocation.Uri.AddCssQuery(QueryString.ApplyReplacements(engine))
        End If
        logger?.WriteLine(String.Format(Language.Literals.ReadingParameter, fileLocation.Localizator))
        Return fileLocation.ReadAllText().ToXHTML()
    End Function

    Public Overrides ReadOnly Property EmptyTable As DataTable
        Get
            Return Nothing
        End Get
    End Property

    Public Overrides Function IndividualTable(context As TranspileContext) As DataTable
        If Me.Location.NullIfEmpty Is Nothing Then
            Throw New NullReferenceException(NameOf(Location))
        End If

        Dim xmlDoc = Me.XmlDocument(context.EngineContext)
        Dim dt As DataTable
        ' Without Path, the serialized document lands in a single cell of a column named json.
        If Me.Path Is Nothing Then
            dt = xmlDoc.ToXml().ToSingleCellDataTable("json")
        Else
            Dim vColumns As IEnumerable(Of String)
            If Me.Columns Is Nothing Then
                vColumns = Nothing
            Else
                ' Column names are split on semicolons and trimmed, so "a; b" selects a and b.
                vColumns = Me.Columns.Split(";").TrimAllWhitespace()
            End If
            dt = xmlDoc.ToDataTable(Me.Path, vColumns)
        End If

        If Me.RowCode IsNot Nothing Then
            ' RowCode is one constant value, copied into a new column on every extracted row.
            Dim colCode = dt.AddColumn(Of String)("RowCode")
            For Each dr In dt.DataRows
                dr(colCode) = Me.RowCode
            Next
        End If
        Return dt
    End Function

End Class
