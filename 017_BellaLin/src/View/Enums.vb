' Enumerations naming the property views for panel user business items and panel dashboards.
Namespace BellaLin.View

    Public Enum ViewsPanelUserBusinessItemProperties
        General
        Format
    End Enum

    Public Enum PanelDashboardPropertiesViews
        General
        Catalog
        Connection
        Parameters
        Reports
        CustomActions
    End Enum
End Namespace
