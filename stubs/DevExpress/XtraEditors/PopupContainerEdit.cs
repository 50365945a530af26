// Stand-in for DevExpress DevExpress.XtraEditors.PopupContainerEdit, written from this project's callers.
using System;
using System.Windows.Forms;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors
{
    /// <summary>A text with a button that drops down Properties.PopupControl; closing it raises Closed.</summary>
    public class PopupContainerEdit : TextEdit
    {
        readonly Button drop = new Button { Text = "▾", Dock = DockStyle.Right, Width = 22, FlatStyle = FlatStyle.Flat };
        ToolStripDropDown popup;

        public PopupContainerEdit()
        {
            drop.Click += (s, e) => ShowPopup();
            Controls.Add(drop);
        }

        protected override RepositoryItem CreateProperties() { return new RepositoryItemPopupContainerEdit(); }

        public new RepositoryItemPopupContainerEdit Properties { get { return (RepositoryItemPopupContainerEdit)base.Properties; } }

        public event DevExpress.XtraEditors.Controls.ClosedEventHandler Closed;

        internal void ShowPopup()
        {
            var content = Properties.PopupControl;
            if (content == null) return;
            var parent = content.Parent;
            popup = new ToolStripDropDown { Padding = Padding.Empty };
            var size = content.Size;
            var host = new ToolStripControlHost(content) { AutoSize = false, Size = size, Padding = Padding.Empty, Margin = Padding.Empty };
            content.Visible = true;
            popup.Items.Add(host);
            popup.Closed += (s, e) =>
            {
                host.Control.Visible = false;
                popup.Items.Clear();
                if (parent != null) parent.Controls.Add(content);
                content.Visible = false;
                Closed?.Invoke(this, new DevExpress.XtraEditors.Controls.ClosedEventArgs());
            };
            popup.Show(this, 0, Height);
        }

        public void ClosePopup() { if (popup != null) popup.Close(); }

        public void CancelPopup() { ClosePopup(); }

    }
}
