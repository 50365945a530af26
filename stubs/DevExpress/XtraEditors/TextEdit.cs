// Stand-in for DevExpress DevExpress.XtraEditors.TextEdit, written from this project's callers.
using System;
using System.Windows.Forms;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors
{
    /// <summary>A one-line text editor over a WinForms TextBox; what the user types is the EditValue.</summary>
    public class TextEdit : BaseEdit
    {
        readonly TextBox box;

        public TextEdit()
        {
            Size = new System.Drawing.Size(100, 20);
            if (!HostsTextBox) return;
            box = CreateTextBox();
            box.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            box.TextChanged += (s, e) => SetValueFromUser(ValueFromText(box.Text));
            Host(box);
        }

        /// <summary>False for the editors that host another WinForms control (lists, dates, numbers).</summary>
        protected virtual bool HostsTextBox { get { return true; } }

        protected virtual TextBox CreateTextBox() { return new TextBox(); }

        protected override RepositoryItem CreateProperties() { return new RepositoryItemTextEdit(); }

        public new RepositoryItemTextEdit Properties { get { return (RepositoryItemTextEdit)base.Properties; } }

        /// <summary>The hosted TextBox.</summary>
        protected TextBox Box { get { return box; } }

        /// <summary>The value that a typed text stands for.</summary>
        protected virtual object ValueFromText(string text) { return text; }

        protected override void ShowValueCore(object value)
        {
            if (box == null) return;
            string t = DisplayText(value);
            if (box.Text != t) box.Text = t;
        }

        protected internal override void OnPropertiesChanged()
        {
            var p = Properties;
            if (box == null) { base.OnPropertiesChanged(); return; }
            box.ReadOnly = p.ReadOnly;
            box.MaxLength = p.MaxLength > 0 ? p.MaxLength : 32767;
            box.UseSystemPasswordChar = p.UseSystemPasswordChar;
            box.PasswordChar = p.PasswordChar;
            box.CharacterCasing = p.CharacterCasing;
            base.OnPropertiesChanged();
        }

        public void SelectAll() { if (box != null) box.SelectAll(); }
        public void Select(int start, int length) { if (box != null) box.Select(start, length); }

        public int SelectionStart { get { return box == null ? 0 : box.SelectionStart; } set { if (box != null) box.SelectionStart = value; } }

        public int SelectionLength { get { return box == null ? 0 : box.SelectionLength; } set { if (box != null) box.SelectionLength = value; } }
    }
}
