''' <summary>
''' Kinds of markdown panel: table or chart.
''' </summary>
Public Enum MarkdownPanelType As Integer
  Table = 0
  Chart = 1
End Enum
