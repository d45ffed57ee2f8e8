''' <summary>
''' Plain data object holding a report panel's name, width and color.
''' </summary>
Public Class ReportPanel
    Implements IReportPanel
    Public Property Name As String Implements IReportPanel.Name
    Public Property Width As PanelWidth Implements IReportPanel.Width
    Public Property Color As String Implements IReportPanel.Color

End Class
