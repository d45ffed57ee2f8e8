' Lets the user pick another catalog for a dashboard through a selection panel built from its
' current catalog definition and guid; the dashboard changes only when MostrarVentana returns
' True.
Imports ValmeZo
Imports DorsaVel.Paneles
Imports DorsaVel.Reports
Imports Sydadex.Sql

Namespace BellaLin
Public Module ExtensionesDeReport
    <Runtime.CompilerServices.Extension()>
    Public Sub ChangeCatalog(dashboard As Dashboard)
        Dim w = New PanelSeleccionCatalogo(dashboard.CatalogDefinition, dashboard.CatalogGuid)

        If VentanaBase.MostrarVentana(w) Then
            dashboard.CatalogDefinition = w.CatalogDefinitionSeleccionado
            dashboard.Catalogo = w.Catalog
        End If
    End Sub

End Module
End Namespace
