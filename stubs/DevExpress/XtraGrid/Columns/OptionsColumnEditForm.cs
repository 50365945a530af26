// Stand-in for DevExpress DevExpress.XtraGrid.Columns.OptionsColumnEditForm, written from this project's callers.
namespace DevExpress.XtraGrid.Columns
{
    public class OptionsColumnEditForm
    {
        public DevExpress.Utils.DefaultBoolean Visible { get; set; }
        public int VisibleIndex { get; set; }
        public string Caption { get; set; }
    }
}
