// Stand-in for DevExpress DevExpress.XtraEditors.Popup.PopupContainerForm, written from this project's callers.
using System;
using System.Windows.Forms;

namespace DevExpress.XtraEditors.Popup
{
    /// <summary>The drop-down window of an editor: its content above a footer with OK and Cancel
    /// (Controls: 0 OK, 1 Cancel, 2 the footer's line, 3 the panel holding the content).</summary>
    public class PopupContainerForm : Form
    {
        internal const int FooterHeight = 32;
        readonly Button ok = new Button { Text = "OK", Width = 70 };
        readonly Button cancel = new Button { Text = "Cancel", Width = 70 };
        readonly Label line = new Label { Height = 1, BorderStyle = BorderStyle.FixedSingle };
        readonly Panel content = new Panel();

        internal PopupContainerForm(Control inner, EventHandler onOk, EventHandler onCancel)
        {
            TopLevel = false;
            FormBorderStyle = FormBorderStyle.None;
            ShowInTaskbar = false;
            inner.Dock = DockStyle.Fill;
            content.Controls.Add(inner);
            ok.Click += onOk;
            cancel.Click += onCancel;
            Controls.AddRange(new Control[] { ok, cancel, line, content });
        }

        protected override void OnLayout(LayoutEventArgs levent)
        {
            base.OnLayout(levent);
            int h = ClientSize.Height - FooterHeight;
            content.SetBounds(0, 0, ClientSize.Width, Math.Max(0, h));
            line.SetBounds(0, h, ClientSize.Width, 1);
            cancel.Location = new System.Drawing.Point(ClientSize.Width - cancel.Width - 4, h + 4);
            ok.Location = new System.Drawing.Point(cancel.Left - ok.Width - 4, h + 4);
        }
    }
}
