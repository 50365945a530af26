// Stand-in for DevExpress DevExpress.XtraEditors.RadioGroupItemsLayout, written from this project's callers.
namespace DevExpress.XtraEditors
{
    public enum RadioGroupItemsLayout { Default, Column, Flow }
}
