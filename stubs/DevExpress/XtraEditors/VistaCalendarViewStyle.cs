// Stand-in for DevExpress DevExpress.XtraEditors.VistaCalendarViewStyle, written from this project's callers.
namespace DevExpress.XtraEditors
{
    public enum VistaCalendarViewStyle { Default, YearsGroupView, CenturyView, All }
}
