// Stand-in for DevExpress DevExpress.XtraEditors.RadioItemHorzAlignment, written from this project's callers.
namespace DevExpress.XtraEditors
{
    public enum RadioItemHorzAlignment { Center, Near, Far, Left = Near, Right = Far }
}
