// Stand-in for DevExpress DevExpress.XtraBars.Navigation.TabPane, written from this project's callers.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DevExpress.XtraBars.Navigation
{
    /// <summary>Pages chosen by buttons in a strip along the top; only the selected page shows.</summary>
    public class TabPane : Control, ISupportInitialize
    {
        readonly NavigationPageCollection pages;
        readonly ToolStrip header = new ToolStrip { Dock = DockStyle.Top, GripStyle = ToolStripGripStyle.Hidden, RenderMode = ToolStripRenderMode.System };
        NavigationPageBase selected;

        public TabPane()
        {
            pages = new NavigationPageCollection(this);
            Controls.Add(header);
        }

        public NavigationPageCollection Pages { get { return pages; } }
        public Size RegularSize { get; set; }
        public DevExpress.Utils.DefaultBoolean AllowCollapse { get; set; } = DevExpress.Utils.DefaultBoolean.Default;

        public NavigationPageBase SelectedPage
        {
            get { return selected; }
            set
            {
                if (selected == value) return;
                selected = value;
                Build();
                SelectedPageChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        public event EventHandler SelectedPageChanged;

        internal void Build()
        {
            header.Items.Clear();
            if (selected == null && pages.Count > 0) selected = pages[0];
            foreach (var page in pages)
            {
                var p = page;
                if (p.Parent != this) Controls.Add(p);
                p.Dock = DockStyle.Fill;
                p.Visible = p == selected;
                var b = new ToolStripButton(p.Caption) { Checked = p == selected, Enabled = p.Enabled, ToolTipText = p.SuperTip == null ? null : p.SuperTip.ToString() };
                b.Click += (s, e) => SelectedPage = p;
                header.Items.Add(b);
            }
            if (selected != null) selected.BringToFront();
        }

        protected override void OnControlAdded(ControlEventArgs e)
        {
            base.OnControlAdded(e);
            var page = e.Control as NavigationPageBase;
            if (page != null) { page.Dock = DockStyle.Fill; page.Visible = page == selected; }
        }

        public void BeginInit() { }
        public void EndInit() { Build(); }

        public DevExpress.Utils.AppearanceObject Appearance { get; } = new DevExpress.Utils.AppearanceObject();

    }
}
