''' <summary>
''' Two panel filter modes, NextPanels (0) and OwnerPanel (1).
''' </summary>
Public Enum PanelFilterMode
    NextPanels
    OwnerPanel
End Enum
