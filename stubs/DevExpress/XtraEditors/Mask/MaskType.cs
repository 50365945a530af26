// Stand-in for DevExpress DevExpress.XtraEditors.Mask.MaskType, written from this project's callers.
namespace DevExpress.XtraEditors.Mask
{
    public enum MaskType { None, DateTime, Numeric, RegEx, Regular, Simple, Custom }
}
