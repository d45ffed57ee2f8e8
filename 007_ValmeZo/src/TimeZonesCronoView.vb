' Serves time zone data from the WindowsTimeZones CSV resource as a DataTable whose columns
' include the names held in these constants.
Imports System.Data
Imports Sydadex.Sql

<Name("Crono$time_zones")>
Public Class TimeZonesCronoView
    Inherits DataTableCronoView
    Implements CalendarCronoView

    Public Const ViewName As String = "crono.time_zones"

    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier


    Public Const DisplaynameColumnName As String = "displayname"
    Public Const IanacodeColumnName As String = "ianacode"
    Public Const StandardnameColumnName As String = "standardname"
    Public Const IdColumnName As String = "id"


    Public Sub New()
    End Sub

    Public Overrides ReadOnly Property EmptyTable As DataTable
        Get
            ' Parses the resource again, then Clear drops its rows so only the column layout
            ' remains; every access re-reads the CSV.
            Dim result = Me.Table()
            result.Clear()
            Return result
        End Get
    End Property

    Public Overrides Function Table() As DataTable
        Return CommonResources.WindowsTimeZones.CsvToDataTable(True, Nothing)
    End Function
End Class
