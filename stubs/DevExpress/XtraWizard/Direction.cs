// Stand-in for DevExpress DevExpress.XtraWizard.Direction, written from this project's callers.
namespace DevExpress.XtraWizard
{
    public enum Direction { Forward, Backward }
}
