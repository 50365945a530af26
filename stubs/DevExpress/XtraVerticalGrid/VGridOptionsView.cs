// Stand-in for DevExpress DevExpress.XtraVerticalGrid.VGridOptionsView, written from this project's callers.
namespace DevExpress.XtraVerticalGrid
{
    public class VGridOptionsView
    {
        public bool AutoScaleBands { get; set; }
        public bool FixRowHeaderPanelWidth { get; set; }
        public int LevelIndent { get; set; }
    }
}
