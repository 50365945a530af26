// Stand-in for DevExpress DevExpress.XtraEditors.Repository.CheckEditImageOptions, written from this project's callers.
using System.Drawing;

namespace DevExpress.XtraEditors.Repository
{
    /// <summary>The images a check box shows for its states.</summary>
    public class CheckEditImageOptions
    {
        public Image ImageChecked { get; set; }
        public Image ImageUnchecked { get; set; }
        public Image ImageGrayed { get; set; }
    }
}
