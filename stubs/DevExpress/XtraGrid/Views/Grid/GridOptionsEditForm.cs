// Stand-in for DevExpress DevExpress.XtraGrid.Views.Grid.GridOptionsEditForm, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Grid
{
    public class GridOptionsEditForm
    {
        public int EditFormColumnCount { get; set; } = 3;

        public EditFormModifiedAction ActionOnModifiedRowChange { get; set; }

    }
}
