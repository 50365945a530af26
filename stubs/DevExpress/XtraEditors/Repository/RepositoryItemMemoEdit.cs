// Stand-in for DevExpress DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit, written from this project's callers.
namespace DevExpress.XtraEditors.Repository
{
    public class RepositoryItemMemoEdit : RepositoryItemTextEdit
    {
        bool wordWrap = true;
        System.Windows.Forms.ScrollBars scrollBars = System.Windows.Forms.ScrollBars.Vertical;

        public bool WordWrap { get { return wordWrap; } set { wordWrap = value; Refresh(); } }
        public System.Windows.Forms.ScrollBars ScrollBars { get { return scrollBars; } set { scrollBars = value; Refresh(); } }
    }
}
