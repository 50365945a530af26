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

        public bool ShowPrintExportProgress { get; set; } = true;
        public string RtfReportHeader { get; set; }
        public bool PrintVertLines { get; set; } = true;
        public bool PrintHorzLines { get; set; } = true;
        public bool PrintPreview { get; set; }
        public bool PrintGroupFooter { get; set; } = true;
        public bool EnableAppearanceOddRow { get; set; }
        public bool EnableAppearanceEvenRow { get; set; }

    }
}
