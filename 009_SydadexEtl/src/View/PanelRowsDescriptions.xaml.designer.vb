Namespace Sydadex.Etl.View
Partial Class PanelRowsDescriptions
    Inherits DorsaVel.Paneles.PanelBase
End Class
End Namespace
