// Stand-in for DevExpress DevExpress.XtraEditors.SplitContainerControl, written from this project's callers.
using System.Windows.Forms;

namespace DevExpress.XtraEditors
{
    /// <summary>Two panels with a splitter between them (a WinForms SplitContainer).</summary>
    public class SplitContainerControl : SplitContainer
    {
        /// <summary>Whether the panels sit side by side (true) or one above the other.</summary>
        public bool Horizontal
        {
            get { return Orientation == Orientation.Vertical; }
            set { Orientation = value ? Orientation.Vertical : Orientation.Horizontal; }
        }

        public int SplitterPosition
        {
            get { return SplitterDistance; }
            set { if (value > 0) try { SplitterDistance = value; } catch (System.InvalidOperationException) { } }
        }

        SplitCollapsePanel collapsePanel;
        bool collapsed;

        public SplitCollapsePanel CollapsePanel { get { return collapsePanel; } set { collapsePanel = value; Collapsed = collapsed; } }

        /// <summary>Hides the CollapsePanel (the second panel when none is named).</summary>
        public bool Collapsed
        {
            get { return collapsed; }
            set
            {
                collapsed = value;
                Panel1Collapsed = value && collapsePanel == SplitCollapsePanel.Panel1;
                Panel2Collapsed = value && collapsePanel != SplitCollapsePanel.Panel1;
            }
        }

        public bool IsPanelCollapsed { get { return Panel1Collapsed || Panel2Collapsed; } }

        public SplitPanelVisibility PanelVisibility
        {
            get { return Panel1Collapsed ? SplitPanelVisibility.Panel2 : Panel2Collapsed ? SplitPanelVisibility.Panel1 : SplitPanelVisibility.Both; }
            set { Panel1Collapsed = value == SplitPanelVisibility.Panel2; Panel2Collapsed = value == SplitPanelVisibility.Panel1; }
        }

        public DevExpress.Utils.AppearanceObject Appearance { get; } = new DevExpress.Utils.AppearanceObject();

    }
}
