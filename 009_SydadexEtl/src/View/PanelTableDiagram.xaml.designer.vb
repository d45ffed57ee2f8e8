Namespace Sydadex.Etl.View
Partial Public Class PanelTableDiagram
    Inherits DorsaVel.Paneles.PanelBase

    Friend WithEvents diagram As Global.DorsaVel.Controls.DiagramView
End Class
End Namespace
