// Stand-in for DevExpress DevExpress.XtraEditors.Repository.RepositoryItemGridLookUpEditBase, written from this project's callers.
using DevExpress.XtraGrid.Views.Grid;

namespace DevExpress.XtraEditors.Repository
{
    /// <summary>A lookup whose drop-down is a grid view (the stand-in drops down a list of DisplayMember).</summary>
    public class RepositoryItemGridLookUpEditBase : RepositoryItemLookUpEditBase
    {
        GridView view;

        public GridView View { get { return view ?? (view = new GridView()); } set { view = value; } }
        public GridView PopupView { get { return View; } set { View = value; } }
        public bool ShowFooter { get; set; }
        public DevExpress.XtraEditors.Controls.TextEditStyles TextEditStyle { get; set; }
    }
}
