' Serves month data from the Months CSV resource as a DataTable whose columns include the names
' held in these constants.
Imports System.Data
Imports Sydadex.Sql

<Name("crono$months")>
Public Class MonthsCronoView
    Inherits DataTableCronoView
    Implements CalendarCronoView
    Implements StableCronoView

    Public Const ViewName As String = "crono.months"

    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    Public Const MonthNumberColumnName As String = "month_number"

    Public Const MonthNameEnColumnName As String = "month_name_en"

    Public Const MonthNameEsColumnName As String = "month_name_es"

    Public Const MonthNameCaColumnName As String = "month_name_ca"

    Public Sub New()
    End Sub

    Public Overrides ReadOnly Property EmptyTable As DataTable
        Get
            ' The resource is parsed again and Clear then removes its rows, leaving only the
            ' columns as the empty layout; each call re-reads the CSV.
            Dim result = Me.Table()
            result.Clear()
            Return result
        End Get
    End Property

    Public Overrides Function Table() As DataTable
        Return CommonResources.Months.CsvToDataTable(True, Nothing)
    End Function

End Class
