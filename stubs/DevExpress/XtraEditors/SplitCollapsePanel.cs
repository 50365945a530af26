// Stand-in for DevExpress DevExpress.XtraEditors.SplitCollapsePanel, written from this project's callers.
namespace DevExpress.XtraEditors
{
    public enum SplitCollapsePanel { None, Panel1, Panel2 }
}
