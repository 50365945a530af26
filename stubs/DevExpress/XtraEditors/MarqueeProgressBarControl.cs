// Stand-in for DevExpress DevExpress.XtraEditors.MarqueeProgressBarControl, written from this project's callers.
using System.Windows.Forms;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors
{
    /// <summary>A progress bar that runs without end (ProgressBarStyle.Marquee).</summary>
    public class MarqueeProgressBarControl : BaseProgressBarControl
    {
        public MarqueeProgressBarControl() { Bar.Style = ProgressBarStyle.Marquee; }

        protected override RepositoryItem CreateProperties() { return new RepositoryItemMarqueeProgressBar(); }

        public new RepositoryItemMarqueeProgressBar Properties { get { return (RepositoryItemMarqueeProgressBar)base.Properties; } }
    }
}
