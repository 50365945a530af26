// Stand-in for DevExpress DevExpress.XtraGrid.Views.Grid.InitNewRowEventHandler, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Grid
{
    public delegate void InitNewRowEventHandler(object sender, InitNewRowEventArgs e);
}
