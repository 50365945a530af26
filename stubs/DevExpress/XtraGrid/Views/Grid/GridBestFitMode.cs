// Stand-in for DevExpress DevExpress.XtraGrid.Views.Grid.GridBestFitMode, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Grid
{
    public enum GridBestFitMode { Default, Fast, Full }
}
