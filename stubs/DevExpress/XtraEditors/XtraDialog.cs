// Stand-in for DevExpress DevExpress.XtraEditors.XtraDialog, written from this project's callers.
using System.Drawing;
using System.Windows.Forms;

namespace DevExpress.XtraEditors
{
    /// <summary>Shows a control in a modal dialog with the given buttons.</summary>
    public static class XtraDialog
    {
        public static DialogResult Show(Control content, string caption, MessageBoxButtons buttons) { return Show(null, content, caption, buttons); }

        public static DialogResult Show(IWin32Window owner, Control content, string caption, MessageBoxButtons buttons)
        {
            using (var form = new Form { Text = caption ?? "", StartPosition = FormStartPosition.CenterParent, FormBorderStyle = FormBorderStyle.FixedDialog, MinimizeBox = false, MaximizeBox = false, ShowInTaskbar = false })
            {
                var bar = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, Height = 36, Padding = new Padding(4) };
                var results = buttons == MessageBoxButtons.OKCancel ? new[] { DialogResult.Cancel, DialogResult.OK }
                    : buttons == MessageBoxButtons.YesNo ? new[] { DialogResult.No, DialogResult.Yes }
                    : buttons == MessageBoxButtons.YesNoCancel ? new[] { DialogResult.Cancel, DialogResult.No, DialogResult.Yes }
                    : buttons == MessageBoxButtons.RetryCancel ? new[] { DialogResult.Cancel, DialogResult.Retry }
                    : buttons == MessageBoxButtons.AbortRetryIgnore ? new[] { DialogResult.Ignore, DialogResult.Retry, DialogResult.Abort }
                    : new[] { DialogResult.OK };
                foreach (var r in results)
                {
                    var b = new Button { Text = r.ToString(), DialogResult = r };
                    bar.Controls.Add(b);
                    if (r == DialogResult.OK || r == DialogResult.Yes) form.AcceptButton = b;
                    if (r == DialogResult.Cancel || r == DialogResult.No) form.CancelButton = b;
                }
                var oldParent = content.Parent;
                var oldDock = content.Dock;
                form.ClientSize = new Size(System.Math.Max(content.Width, 240), content.Height + bar.Height);
                content.Dock = DockStyle.Fill;
                form.Controls.Add(content);
                form.Controls.Add(bar);
                var result = owner != null ? form.ShowDialog(owner) : form.ShowDialog();
                form.Controls.Remove(content);
                content.Dock = oldDock;
                if (oldParent != null) oldParent.Controls.Add(content);
                return result;
            }
        }
    }
}
