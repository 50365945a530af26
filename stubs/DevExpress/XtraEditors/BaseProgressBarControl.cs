// Stand-in for DevExpress DevExpress.XtraEditors.BaseProgressBarControl, written from this project's callers.
using System.Windows.Forms;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors
{
    /// <summary>A progress bar over a WinForms ProgressBar.</summary>
    public class BaseProgressBarControl : BaseEdit
    {
        readonly ProgressBar bar = new ProgressBar();

        public BaseProgressBarControl()
        {
            Host(bar);
            Size = new System.Drawing.Size(100, 18);
        }

        protected ProgressBar Bar { get { return bar; } }

        protected override RepositoryItem CreateProperties() { return new RepositoryItemBaseProgressBar(); }
    }
}
