' Edits a markdown panel's query by converting the panel to a data panel against a catalog,
' showing a query properties window, and writing the edited query back only when that window
' returns True.
Imports ValmeZo

Namespace Sydadex.Etl
Public Module ExtensionesDeMarkdownPanel
    Public Function EditQuery(markdownPanel As MarkdownPanel, Optional cat As ICommonCatalog = Nothing) As Boolean

        If cat Is Nothing Then
            ' A missing catalog is deserialized from the panel's own catalog location.
            cat = markdownPanel.CatalogLocation.FileLocation.SydadexDeserialize(Of ICommonCatalog)
        End If

        Dim dataPanel = markdownPanel.ToDataPanel(cat)

        Dim panelOptions = New Wpf.Reports.PanelQueryPropertiesOptions(dataPanel.Consulta, dataPanel.Consulta.Catalog, markdownPanel.CatalogLocation.FileLocation)

        Dim panelProps = New Wpf.Reports.PanelQueryProperties(panelOptions)

        If Wpf.Paneles.VentanaBase.MostrarVentana(panelProps) = True Then
            dataPanel.Consulta = panelProps.Query

            markdownPanel.Update(dataPanel)
            Return True
        Else
            Return False
        End If

    End Function

End Module
End Namespace
