// Stand-in for DevExpress DevExpress.XtraEditors.FormIconOptions, written from this project's callers.
using System.Drawing;
using System.Windows.Forms;

namespace DevExpress.XtraEditors
{
    /// <summary>The icon of an XtraForm: set here, it becomes the form's Icon.</summary>
    public class FormIconOptions
    {
        readonly Form owner;

        internal FormIconOptions(Form owner) { this.owner = owner; }

        public Icon Icon { get { return owner.Icon; } set { if (value != null) owner.Icon = value; } }
        public bool ShowIcon { get { return owner.ShowIcon; } set { owner.ShowIcon = value; } }
        public Image LargeImage { get; set; }
    }
}
