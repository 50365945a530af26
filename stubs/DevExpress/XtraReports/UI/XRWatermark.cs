// Stand-in for DevExpress DevExpress.XtraReports.UI.XRWatermark, written from this project's callers.
namespace DevExpress.XtraReports.UI
{
    public class XRWatermark : XtraPrinting.Drawing.PageWatermark
    {
    }
}
