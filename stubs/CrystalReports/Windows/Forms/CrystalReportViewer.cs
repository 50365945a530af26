// Stand-in for Crystal Reports CrystalDecisions.Windows.Forms.CrystalReportViewer, written from this project's callers.
using System.Windows.Forms;

namespace CrystalDecisions.Windows.Forms
{
    /// <summary>
    /// The report viewer control: it keeps the report it is given and its display settings; it
    /// draws no report (the stand-in renders nothing).
    /// </summary>
    public class CrystalReportViewer : Control
    {
        public object ReportSource { get; set; }
        public int ActiveViewIndex { get; set; }
        public BorderStyle BorderStyle { get; set; }
        public string SelectionFormula { get; set; } = string.Empty;
        public string ViewTimeSelectionFormula { get; set; } = string.Empty;
        public bool DisplayToolbar { get; set; } = true;
        public bool ShowCloseButton { get; set; } = true;
        public bool ShowCopyButton { get; set; } = true;
        public bool ShowGotoPageButton { get; set; } = true;
        public bool ShowGroupTreeButton { get; set; } = true;
        public bool ShowLogo { get; set; } = true;
        public bool ShowPageNavigateButtons { get; set; } = true;
        public bool ShowParameterPanelButton { get; set; } = true;
        public bool ShowRefreshButton { get; set; } = true;
        public ToolPanelViewType ToolPanelView { get; set; }
    }
}
