Namespace Reports
Partial Public Class PanelSelectTop

End Class
End Namespace
