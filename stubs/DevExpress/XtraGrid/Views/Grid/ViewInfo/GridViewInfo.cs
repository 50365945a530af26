// Stand-in for DevExpress DevExpress.XtraGrid.Views.Grid.ViewInfo.GridViewInfo, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Grid.ViewInfo
{
    public class GridViewInfo
    {
        /// <summary>The rows shown on screen, with their bounds.</summary>
        public System.Collections.Generic.List<GridRowInfo> RowsInfo { get; } = new System.Collections.Generic.List<GridRowInfo>();
    }
}
