// Stand-in for DevExpress DevExpress.XtraGrid.Views.Grid.GridOptionsPrint, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Grid
{
    /// <summary>Print settings; the stand-in's exports write the shown columns and rows whatever these say.</summary>
    public class GridOptionsPrint
    {
        public bool PrintFooter { get; set; } = true;
        public bool UsePrintStyles { get; set; } = true;
        public bool AutoWidth { get; set; } = true;
        public bool ExpandAllDetails { get; set; }
        public bool ExpandAllGroups { get; set; } = true;
        public bool PrintDetails { get; set; }
        public bool PrintFilterInfo { get; set; }

    }
}
