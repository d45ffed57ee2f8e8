Namespace Reports
Partial Class PanelSeleccionCatalogo

End Class
End Namespace
