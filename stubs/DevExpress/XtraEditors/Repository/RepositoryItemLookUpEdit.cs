// Stand-in for DevExpress DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit, written from this project's callers.
namespace DevExpress.XtraEditors.Repository
{
    public class RepositoryItemLookUpEdit : RepositoryItemLookUpEditBase
    {
        public DevExpress.XtraEditors.Controls.LookUpColumnInfoCollection Columns { get; } = new DevExpress.XtraEditors.Controls.LookUpColumnInfoCollection();
        public bool PopupSizeable { get; set; } = true;
        public DevExpress.XtraEditors.Controls.BestFitMode BestFitMode { get; set; }
        public int DropDownRows { get; set; } = 7;
        public DevExpress.XtraEditors.Controls.SearchMode SearchMode { get; set; }
        public int AutoSearchColumnIndex { get; set; }
        public bool AllowFocused { get; set; } = true;

    }
}
