// Stand-in for DevExpress DevExpress.XtraEditors.XtraInputBox, written from this project's callers.
using System.Drawing;
using System.Windows.Forms;

namespace DevExpress.XtraEditors
{
    /// <summary>Asks for one value in a modal dialog; returns the answer, or null when cancelled.</summary>
    public static class XtraInputBox
    {
        public static string Show(string prompt, string title, string defaultResponse)
        {
            object r = Show(new XtraInputBoxArgs { Prompt = prompt, Caption = title, DefaultResponse = defaultResponse });
            return r == null ? null : r.ToString();
        }

        public static object Show(XtraInputBoxArgs args)
        {
            var editor = args.Editor ?? new TextEdit();
            editor.EditValue = args.DefaultResponse;
            using (var form = new Form { Text = args.Caption ?? "", StartPosition = FormStartPosition.CenterParent, FormBorderStyle = FormBorderStyle.FixedDialog, MinimizeBox = false, MaximizeBox = false, ShowInTaskbar = false, ClientSize = new Size(360, 110) })
            {
                var label = new Label { Text = args.Prompt ?? "", Location = new Point(10, 10), Size = new Size(340, 20) };
                editor.Location = new Point(10, 36);
                editor.Size = new Size(340, 20);
                var ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Location = new Point(194, 72) };
                var cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(275, 72) };
                form.Controls.AddRange(new Control[] { label, editor, ok, cancel });
                form.AcceptButton = ok;
                form.CancelButton = cancel;
                var result = args.Owner != null ? form.ShowDialog(args.Owner) : form.ShowDialog();
                form.Controls.Remove(editor);
                return result == DialogResult.OK ? editor.EditValue : null;
            }
        }
    }
}
