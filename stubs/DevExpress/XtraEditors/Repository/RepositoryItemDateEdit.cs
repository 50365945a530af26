// Stand-in for DevExpress DevExpress.XtraEditors.Repository.RepositoryItemDateEdit, written from this project's callers.
using System;
using DevExpress.Utils;

namespace DevExpress.XtraEditors.Repository
{
    public class RepositoryItemDateEdit : RepositoryItemPopupBase
    {
        DateTime minValue = DateTime.MinValue, maxValue = DateTime.MaxValue;

        public RepositoryItemDateEdit() { }

        public RepositoryItemTimeEdit CalendarTimeProperties { get; } = new RepositoryItemTimeEdit();

        public DateTime MinValue { get { return minValue; } set { minValue = value; Refresh(); } }
        public DateTime MaxValue { get { return maxValue; } set { maxValue = value; Refresh(); } }
        public RepositoryItemTimeEdit VistaTimeProperties { get; } = new RepositoryItemTimeEdit();

        public DevExpress.XtraEditors.VistaCalendarViewStyle VistaCalendarViewStyle { get; set; }
        public object NullDate { get; set; }
        public DevExpress.Utils.DefaultBoolean AllowNullInput { get; set; }
        public DevExpress.Utils.DefaultBoolean AllowDropDownWhenReadOnly { get; set; }

    }
}
