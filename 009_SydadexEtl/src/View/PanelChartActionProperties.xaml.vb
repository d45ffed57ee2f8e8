Namespace Sydadex.Etl.View
    Partial Public Class PanelChartActionProperties

    End Class
End Namespace
