// Stand-in for DevExpress DevExpress.XtraEditors.Controls.EditorButtonImageOptions, written from this project's callers.
using System.Drawing;

namespace DevExpress.XtraEditors.Controls
{
    public class EditorButtonImageOptions
    {
        public Image Image { get; set; }
        public ImageLocation Location { get; set; }
    }
}
