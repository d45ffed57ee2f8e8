Partial Public Interface IReportBase
    ''' <summary>The icon chosen for the report or folder; Nothing shows the default image.</summary>
    Property Icon16 As Images16?
End Interface

Partial Public MustInherit Class ReportBase
    Public Property Icon16 As Images16? Implements IReportBase.Icon16
End Class
