// Stand-in for DevExpress DevExpress.Data.CustomSummaryEventHandler, written from this project's callers.
namespace DevExpress.Data
{
    public delegate void CustomSummaryEventHandler(object sender, CustomSummaryEventArgs e);
}
