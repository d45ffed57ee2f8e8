/*
 * Holds a single enumeration with three named members.
 */
namespace Sydadex.Etl.View {
    /// <summary>
    /// Underlying values default to 0, 1 and 2 in declaration order.
    /// </summary>
    public enum ProjectDiagramWithControlViews { Code, Values, LastsLoads }
}
