// Stand-in for DevExpress DevExpress.XtraEditors.MemoEdit, written from this project's callers.
using System.Windows.Forms;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors
{
    /// <summary>A multi-line TextEdit.</summary>
    public class MemoEdit : TextEdit
    {
        protected override TextBox CreateTextBox() { return new TextBox { Multiline = true, AcceptsReturn = true, ScrollBars = ScrollBars.Vertical }; }

        protected override RepositoryItem CreateProperties() { return new RepositoryItemMemoEdit(); }

        public new RepositoryItemMemoEdit Properties { get { return (RepositoryItemMemoEdit)base.Properties; } }

        protected internal override void OnPropertiesChanged()
        {
            Box.WordWrap = Properties.WordWrap;
            Box.ScrollBars = Properties.ScrollBars;
            base.OnPropertiesChanged();
        }
    }
}
