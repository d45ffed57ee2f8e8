namespace BellaLin.View;

/// <summary>
/// It represents the views that can be shown on Dashboard Navigator's content panel.
/// </summary>
public enum DashboardNavigatorViews
{
    /// <summary>
    /// Being first, Catalog is the enum's default value.
    /// </summary>
    Catalog,
    Reports
}
