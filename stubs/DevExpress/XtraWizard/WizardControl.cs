// Stand-in for DevExpress DevExpress.XtraWizard.WizardControl, written from this project's callers.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DevExpress.XtraWizard
{
    /// <summary>Pages shown one at a time under a title, with Back, Next, Finish and Cancel buttons; a page's
    /// PageValidating handlers decide whether the wizard moves on, and Finish raises FinishClick.</summary>
    public class WizardControl : Control, ISupportInitialize
    {
        readonly WizardPageCollection pages;
        readonly Label title = new Label { Dock = DockStyle.Top, Height = 44, Font = new Font(Control.DefaultFont.FontFamily, 11f, FontStyle.Bold), Padding = new Padding(8, 4, 8, 4) };
        readonly FlowLayoutPanel buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, Height = 38, FlowDirection = FlowDirection.RightToLeft, Padding = new Padding(6) };
        readonly Button back = new Button { Text = "< Back" }, next = new Button { Text = "Next >" }, finish = new Button { Text = "Finish" }, cancel = new Button { Text = "Cancel" };
        BaseWizardPage selected;

        public WizardControl()
        {
            pages = new WizardPageCollection(this);
            buttons.Controls.AddRange(new Control[] { cancel, finish, next, back });
            Controls.Add(buttons);
            Controls.Add(title);
            back.Click += (s, e) => Move(-1);
            next.Click += (s, e) => Move(1);
            finish.Click += (s, e) =>
            {
                if (selected != null && !selected.Validate(Direction.Forward)) return;
                FinishClick?.Invoke(this, new CancelEventArgs());
            };
            cancel.Click += (s, e) => CancelClick?.Invoke(this, new CancelEventArgs());
            Dock = DockStyle.Fill;
        }

        public WizardPageCollection Pages { get { return pages; } }

        public BaseWizardPage SelectedPage
        {
            get { return selected; }
            set { selected = value; ShowPage(); SelectedPageChanged?.Invoke(this, EventArgs.Empty); }
        }

        internal int SelectedPageIndex { get { return pages.IndexOf(selected); } set { if (value >= 0 && value < pages.Count) SelectedPage = pages[value]; } }

        public event CancelEventHandler FinishClick;
        internal event CancelEventHandler CancelClick;
        public event EventHandler SelectedPageChanged;

        void Move(int step)
        {
            if (selected == null) return;
            if (!selected.Validate(step > 0 ? Direction.Forward : Direction.Backward)) return;
            int i = pages.IndexOf(selected) + step;
            if (i >= 0 && i < pages.Count) SelectedPage = pages[i];
        }

        internal void ShowPage()
        {
            if (selected == null && pages.Count > 0) selected = pages[0];
            foreach (var p in pages)
            {
                if (p.Parent != this) Controls.Add(p);
                p.Dock = DockStyle.Fill;
                p.Visible = p == selected;
            }
            if (selected != null)
            {
                selected.BringToFront();
                title.Text = selected.Text + (string.IsNullOrEmpty(selected.DescriptionText) ? "" : Environment.NewLine + selected.DescriptionText);
            }
            int i = pages.IndexOf(selected);
            back.Enabled = i > 0 && selected.AllowBack;
            next.Enabled = i >= 0 && i < pages.Count - 1 && selected.AllowNext;
            finish.Enabled = i == pages.Count - 1;
            cancel.Enabled = selected == null || selected.AllowCancel;
        }

        public void BeginInit() { }
        public void EndInit() { ShowPage(); }
    }
}
