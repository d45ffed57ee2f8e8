''' <summary>
''' The options of a <see cref="Controls.TabsResult"/>: the project whose runs it shows ("None": the editor's own),
''' whether the run's messages and result tables are also reported outside the control, and its plugins
''' (<see cref="ResultMessagesPluginViewModel"/>, <see cref="CacheManagerResultPluginViewModel"/>,
''' <see cref="DBExplorerResultPluginViewModel"/>).
''' </summary>
Public Class TabsResultViewModel
    Public Property Project As String
    Public Property DesactivarReportarMessages As Boolean
    Public Property DesactivarReportarDBTables As Boolean
    Public ReadOnly Property Plugins As New List(Of Object)
End Class
