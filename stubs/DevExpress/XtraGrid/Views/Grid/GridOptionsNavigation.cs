// Stand-in for DevExpress DevExpress.XtraGrid.Views.Grid.GridOptionsNavigation, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Grid
{
    public class GridOptionsNavigation
    {
        public bool AutoMoveRowFocus { get; set; }
        public bool EnterMoveNextColumn { get; set; }
        public bool AutoFocusNewRow { get; set; }
    }
}
