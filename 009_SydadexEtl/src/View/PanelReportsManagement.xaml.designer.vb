Namespace Sydadex.Etl.View
Partial Public Class PanelReportsManagement
    Inherits DorsaVel.Paneles.PanelBase

    Friend WithEvents RibbonTabInicio As Global.DevExpress.Xpf.Ribbon.RibbonPage

    Friend WithEvents listView As Global.Sydadex.Etl.View.ListViewEtlReports
End Class
End Namespace
