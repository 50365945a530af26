// Stand-in for DevExpress DevExpress.XtraEditors.ButtonEdit, written from this project's callers.
using System.Windows.Forms;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors
{
    /// <summary>A TextEdit with buttons on its right; a click raises ButtonClick.</summary>
    public class ButtonEdit : TextEdit
    {
        readonly FlowLayoutPanel strip = new FlowLayoutPanel { Dock = DockStyle.Right, AutoSize = true, WrapContents = false, Padding = Padding.Empty, Margin = Padding.Empty };

        public ButtonEdit()
        {
            Controls.Add(strip);
        }

        protected override RepositoryItem CreateProperties() { return new RepositoryItemButtonEdit(); }

        public new RepositoryItemButtonEdit Properties { get { return (RepositoryItemButtonEdit)base.Properties; } }

        public event ButtonPressedEventHandler ButtonClick;
        public event ButtonPressedEventHandler ButtonPressed;

        /// <summary>Whether the buttons are drawn as WinForms buttons (not for editors whose hosted control has its own).</summary>
        protected virtual bool ShowsButtons { get { return true; } }

        protected internal override void OnPropertiesChanged()
        {
            base.OnPropertiesChanged();
            foreach (EditorButton b in Properties.Buttons) b.Owner = this;
            if (!ShowsButtons) return;
            strip.Controls.Clear();
            foreach (EditorButton b in Properties.Buttons)
            {
                if (!b.Visible) continue;
                var eb = b;
                var button = new Button { Width = 22, Height = Height, Margin = Padding.Empty, Enabled = b.Enabled, Image = b.Image, FlatStyle = FlatStyle.Flat };
                button.Text = b.Image != null ? "" : !string.IsNullOrEmpty(b.Caption) ? b.Caption : Glyph(b.Kind);
                if (button.Text.Length > 2) button.Width = TextRenderer.MeasureText(button.Text, Font).Width + 10;
                button.Click += (s, e) => PerformClick(eb);
                strip.Controls.Add(button);
            }
        }

        static string Glyph(ButtonPredefines kind)
        {
            switch (kind)
            {
                case ButtonPredefines.Combo: case ButtonPredefines.Down: case ButtonPredefines.DropDown: return "▾";
                case ButtonPredefines.Close: case ButtonPredefines.Delete: case ButtonPredefines.Clear: return "×";
                case ButtonPredefines.Plus: return "+";
                case ButtonPredefines.Minus: return "-";
                case ButtonPredefines.OK: return "✓";
                case ButtonPredefines.Search: return "?";
                default: return "…";
            }
        }

        public void PerformClick(EditorButton button)
        {
            var e = new ButtonPressedEventArgs(button);
            ButtonPressed?.Invoke(this, e);
            ButtonClick?.Invoke(this, e);
            Properties.RaiseButtonClick(this, e);
        }
    }
}
