// Stand-in for DevExpress DevExpress.XtraEditors.SplitPanelVisibility, written from this project's callers.
namespace DevExpress.XtraEditors
{
    public enum SplitPanelVisibility { Both, Panel1, Panel2 }
}
