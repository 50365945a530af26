// Stand-in for DevExpress DevExpress.Data.CustomSummaryProcess, written from this project's callers.
namespace DevExpress.Data
{
    public enum CustomSummaryProcess { Start, Calculate, Finalize }
}
