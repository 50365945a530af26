// Stand-in for DevExpress DevExpress.XtraBars.Alerter.AlertClickEventHandler, written from this project's callers.
namespace DevExpress.XtraBars.Alerter
{
    public delegate void AlertClickEventHandler(object sender, AlertClickEventArgs e);
}
