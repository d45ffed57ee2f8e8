''' <summary>
''' The printable report document (FileExtensions.prn) that IPrintableReportService's members
''' receive; its callers read no member of it.
''' </summary>
Public Class PrintableReport
End Class
