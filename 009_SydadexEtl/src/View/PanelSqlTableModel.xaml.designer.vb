Namespace Sydadex.Etl.View
Partial Public Class PanelSqlTableModel
    Inherits DorsaVel.Paneles.PanelBase

    Friend WithEvents GridValues As Global.DorsaVel.Controls.ControlVerValoresTabla
End Class
End Namespace
