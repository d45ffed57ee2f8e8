Namespace Sydadex.Etl.View
Partial Class PanelTableProperties
    Inherits DorsaVel.Paneles.PanelBase
End Class
End Namespace
