// Stand-in for DevExpress DevExpress.XtraGrid.Views.Base.BeforePrintRowEventHandler, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Base
{
    public delegate void BeforePrintRowEventHandler(object sender, DevExpress.XtraGrid.Views.Printing.CancelPrintRowEventArgs e);
}
