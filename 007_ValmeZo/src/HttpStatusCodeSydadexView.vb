' Checks a URL and reports its HTTP status as a one-row table. IndividualTable resolves Location
' to a UriLocation, applies context replacements to the header, query string and form data, logs
' the download and reads the status code; the second constructor makes a copy whose settings can
' be overridden by a data row.
Imports Sydadex.Sql
Imports System.Net

<Name("Sydadex$http_status_code")>
Public Class HttpStatusCodeSydadexView
    Inherits DataTableWithDataPropertySydadexView
    Implements EtlSydadexView

    Public Const ViewName = "sydadex.http_status_code"

    Public Shared ReadOnly Identifier As Sql.IIdentifier = "sydadex.http_status_code".ToIdentifier

    Public Const LocationColumnName = "location"

    Public Const StatuscodeColumnName = "statuscode"

    Public Const StatusColumnName = "status"

    Public Property Location As String

    Public Property HttpHeader As String

    Public Property FormData As String

    Public Property QueryString As String

    Public Const DatetimeColumnName = "datetime"

    Sub New()
    End Sub

    ''' <summary>
    ''' Each setting comes from the row's column of the same name when that column exists, otherwise
    ''' from original, so a row may override some settings and inherit the rest.
    ''' </summary>
    Sub New(original As HttpStatusCodeSydadexView, row As DataRow)
        Me.Location = row.GetValueIfExistsColumn(NameOf(Location), original.Location)
        Me.HttpHeader = row.GetValueIfExistsColumn(NameOf(HttpHeader), original.HttpHeader)
        Me.QueryString = row.GetValueIfExistsColumn(NameOf(QueryString), original.QueryString)
        Me.FormData = row.GetValueIfExistsColumn(NameOf(FormData), original.FormData)
        Me.ParallelExecution = row.GetValueIfExistsColumn(NameOf(ParallelExecution), original.ParallelExecution)
        Me.MaxDegreeOfParallelism = row.GetValueIfExistsColumn(NameOf(MaxDegreeOfParallelism), original.MaxDegreeOfParallelism)
    End Sub

    Public Overrides ReadOnly Property EmptyTable As DataTable
        Get
            Dim result As New DataTable
            result.AddColumn(Of String)(NameOf(Location))
            result.AddColumn(Of Integer)("StatusCode")
            result.AddColumn(Of String)("Status")
            ' NameOf(DateTime) makes this column "DateTime", not the lowercase DatetimeColumnName
            ' constant.
            result.AddColumn(Of Date)(NameOf(DateTime))
            Return result
        End Get
    End Property

    Public Overrides Function IndividualTable(context As TranspileContext) As DataTable

        Dim queryParameters As New List(Of Dictionary(Of String, Object))

        Dim target As UriLocation = Me.Location.ToUri.ToFileLocation
        target.HttpHeader = Me.HttpHeader.ApplyReplacements(context.EngineContext)
        target.QueryString = Me.QueryString.ApplyReplacements(context.EngineContext)
        target.FormData = Me.FormData.ApplyReplacements(context.EngineContext)

        Dim engineContext = context.EngineContext

        engineContext?.WriteText(String.Format(Language.Literals.DownloadingParameter, target.ActualUri.ToString))

        Dim code As HttpStatusCode = target.StatusCode

        Dim dt As DataTable = Me.EmptyTable

        ' Values follow EmptyTable's column order; code 404 gives 404 and "NotFound", and the time
        ' is the local clock when the row is built, after the status was read.
        dt.Rows.Add({Me.Location, CInt(code), code.ToString, DateTime.Now})

        Return dt

    End Function

End Class
