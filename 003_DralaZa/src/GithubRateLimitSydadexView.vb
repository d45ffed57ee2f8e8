' Reads GitHub's rate_limit endpoint and returns one row per resource category with its limit,
' used, remaining and reset time. The request carries the configured token when there is one, and
' the raw JSON is logged before conversion.
Imports ValmeZo
Imports Sydadex.Sql

''' <summary>
''' https://docs.github.com/en/rest/rate-limit/rate-limit?apiVersion=2022-11-28
''' </summary>
<Name("Github$rate_limit")>
Public Class GithubRateLimitSydadexView
  Inherits DataTableCronoView
  Implements CloudSydadexView

  Public Const ViewName = "github.rate_limit"
  Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

  Public Sub New()
  End Sub

  Public Overrides ReadOnly Property EmptyTable As DataTable
    Get
      Return Nothing
    End Get
  End Property

  Public Overrides Function Table(context As TranspileContext) As DataTable
    Dim options = New HttpClientOptions
    Dim loc = CType(New Uri(ExtensionesDeOctokit.ApiBaseAddress, "rate_limit").ToFileLocation, UriLocation)
    Dim token = Config.Common.GitHubToken.Token
    ' No Authorization header is added when no token is configured.
    If token IsNot Nothing Then
      loc.HttpHeader = $"Authorization: token {token}".NoTranslate
    End If
    Dim element = loc.ReadAllText.ToJsonElement

    context.Logger?.WriteLine(New ContentLogMessage(String.Format(Language.Literals.ReadingParameter, loc.Localizator), element) With {.Source = loc})
    Const resourcesFormat = "key;value.limit;value.used;value.remaining;value.reset"
    ' Each entry under resources becomes a row holding its key and the four fields of its value,
    ' in the order given by resourcesFormat.
    Dim dt = element.ToDataTable("$.resources[*]", resourcesFormat)
    Dim dcResetTime = dt.AddColumn(Of Date?)("ResetTime")
    Dim dcReset = dt.GetColumnByName("reset")
    For Each dr In dt.DataRows
      Dim value = dr.GetItem(Of Long)(dcReset)
      ' reset is a Unix epoch value; it is converted into the nullable ResetTime column, and the
      ' raw column is removed after the loop.
      dr.Item(dcResetTime) = value.UnixEpochToDateTime
    Next
    dt.Columns.Remove(dcReset)

    Return dt
  End Function

End Class
