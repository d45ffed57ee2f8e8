''' <summary>
''' An editor of a markdown document that can take display panels (the .display files its image links show): where
''' its cursor is, its text, where new display files go, and how it takes the link of a new one.
''' </summary>
Public Interface IDisplayPanelEditor
    Property CurrentTextPosition As System.Drawing.Point
    ReadOnly Property Text As String
    Function CreateDisplayFileOptions() As CreateDisplayFileOptions
    Sub OnNewDisplayPanelCreated(file As FileLocation, markdownLinkText As String)
End Interface
