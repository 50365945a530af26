// Stand-in for DevExpress DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit, written from this project's callers.
namespace DevExpress.XtraEditors.Repository
{
    /// <summary>A check box's caption and the values that stand for checked and unchecked.</summary>
    public class RepositoryItemCheckEdit : RepositoryItem
    {
        string caption = "";
        object valueChecked = true, valueUnchecked = false, valueGrayed;

        public string Caption { get { return caption; } set { caption = value; Refresh(); } }
        public object ValueChecked { get { return valueChecked; } set { valueChecked = value; Refresh(); } }
        public object ValueUnchecked { get { return valueUnchecked; } set { valueUnchecked = value; Refresh(); } }
        public object ValueGrayed { get { return valueGrayed; } set { valueGrayed = value; Refresh(); } }
    }
}
