// Stand-in for DevExpress DevExpress.XtraTab.XtraTabPage, written from this project's callers.
using System.Windows.Forms;

namespace DevExpress.XtraTab
{
    /// <summary>A WinForms TabPage; PageVisible shows or hides its tab.</summary>
    public class XtraTabPage : TabPage
    {
        bool pageVisible = true;

        internal XtraTabControl Owner { get; set; }

        /// <summary>The page's colours (not applied by this stand-in).</summary>
        public PageAppearance Appearance { get; } = new PageAppearance();

        public bool PageVisible
        {
            get { return pageVisible; }
            set { pageVisible = value; if (Owner != null) Owner.ShowPages(); }
        }
    }
}
