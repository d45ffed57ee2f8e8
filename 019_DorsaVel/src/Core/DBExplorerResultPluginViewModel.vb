''' <summary>
''' Plugin of a <see cref="Controls.TabsResult"/>: the result tables may be opened in the database explorer.
''' </summary>
Public Class DBExplorerResultPluginViewModel
End Class
