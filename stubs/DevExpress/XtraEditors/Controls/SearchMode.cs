// Stand-in for DevExpress DevExpress.XtraEditors.Controls.SearchMode, written from this project's callers.
namespace DevExpress.XtraEditors.Controls
{
    public enum SearchMode { AutoFilter, AutoComplete }
}
