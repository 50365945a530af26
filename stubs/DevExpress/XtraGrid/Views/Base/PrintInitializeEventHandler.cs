// Stand-in for DevExpress DevExpress.XtraGrid.Views.Base.PrintInitializeEventHandler, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Base
{
    public delegate void PrintInitializeEventHandler(object sender, PrintInitializeEventArgs e);
}
