''' <summary>
''' Plain data object for a named report made of rows.
''' </summary>
Public Class ReportWeb
    Implements IReportWeb
    Public Property Name As String Implements IReportWeb.Name
    Public Property Rows As IEnumerable(Of IReportRow) Implements IReportWeb.Rows

End Class
