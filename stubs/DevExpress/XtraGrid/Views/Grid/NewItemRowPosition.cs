// Stand-in for DevExpress DevExpress.XtraGrid.Views.Grid.NewItemRowPosition, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Grid
{
    public enum NewItemRowPosition { None, Top, Bottom }
}
