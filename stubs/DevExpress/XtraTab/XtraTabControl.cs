// Stand-in for DevExpress DevExpress.XtraTab.XtraTabControl, written from this project's callers.
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace DevExpress.XtraTab
{
    /// <summary>A WinForms TabControl showing the visible pages of TabPages.</summary>
    public class XtraTabControl : TabControl, ISupportInitialize
    {
        readonly XtraTabPageCollection pages;
        bool showing;

        public XtraTabControl()
        {
            pages = new XtraTabPageCollection(this);
            Selecting += (s, e) =>
            {
                if (showing || SelectedPageChanging == null) return;
                var args = new TabPageChangingEventArgs(SelectedTabPage, e.TabPage as XtraTabPage);
                SelectedPageChanging(this, args);
                e.Cancel = args.Cancel;
            };
            SelectedIndexChanged += (s, e) =>
            {
                var now = SelectedTabPage;
                if (!showing) SelectedPageChanged?.Invoke(this, new TabPageChangedEventArgs(last, now));
                last = now;
            };
        }

        public new XtraTabPageCollection TabPages { get { return pages; } }

        /// <summary>The control's colours and font (not applied by this stand-in).</summary>
        public new DevExpress.Utils.AppearanceObject Appearance { get; } = new DevExpress.Utils.AppearanceObject();

        public XtraTabPage SelectedTabPage
        {
            get { return SelectedTab as XtraTabPage; }
            set { if (value != null && base.TabPages.Contains(value)) SelectedTab = value; }
        }

        public int SelectedTabPageIndex
        {
            get { return SelectedTabPage == null ? -1 : pages.IndexOf(SelectedTabPage); }
            set { if (value >= 0 && value < pages.Count) SelectedTabPage = pages[value]; }
        }

        XtraTabPage last;

        public event TabPageChangedEventHandler SelectedPageChanged;
        public event TabPageChangingEventHandler SelectedPageChanging;

        internal void ShowPages()
        {
            showing = true;
            try
            {
                var selected = SelectedTab;
                base.TabPages.Clear();
                foreach (var p in pages) if (p.PageVisible) base.TabPages.Add(p);
                if (selected != null && base.TabPages.Contains(selected)) SelectedTab = selected;
            }
            finally { showing = false; }
        }

        public void BeginInit() { }
        public void EndInit() { }

        public void BeginUpdate() { SuspendLayout(); }
        public void EndUpdate() { ResumeLayout(); }

    }
}
