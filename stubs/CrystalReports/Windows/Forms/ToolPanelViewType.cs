// Stand-in for Crystal Reports CrystalDecisions.Windows.Forms.ToolPanelViewType, written from this project's callers.
namespace CrystalDecisions.Windows.Forms
{
    public enum ToolPanelViewType
    {
        None,
        GroupTree,
        ParameterPanel
    }
}
