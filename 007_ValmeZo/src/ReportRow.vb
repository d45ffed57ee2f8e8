''' <summary>
''' Plain data object for a named report row holding panels.
''' </summary>
Public Class ReportRow
    Implements IReportRow
    Public Property Name As String Implements IReportRow.Name
    Public Property Items As IEnumerable(Of IReportPanel) Implements IReportRow.Items

End Class
