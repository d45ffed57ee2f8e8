''' <summary>
''' Plain holder for a report's text together with its name and path, exposed through
''' ISaveAnalysisReport.
''' </summary>
Public Class SaveAnalysisReport
    Inherits Object
    Implements ISaveAnalysisReport

    Public Property Path As String Implements ISaveAnalysisReport.Path
    Public Property Name As String Implements ISaveAnalysisReport.Name
    Public Property Report As String Implements ISaveAnalysisReport.Report


End Class
