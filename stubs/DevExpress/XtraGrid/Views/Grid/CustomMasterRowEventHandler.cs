// Stand-in for DevExpress DevExpress.XtraGrid.Views.Grid.CustomMasterRowEventHandler, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Grid
{
    public delegate void CustomMasterRowEventHandler(object sender, CustomMasterRowEventArgs e);
}
