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
            SelectedIndexChanged += (s, e) => { if (!showing) SelectedPageChanged?.Invoke(this, EventArgs.Empty); };
        }

        public new XtraTabPageCollection TabPages { get { return pages; } }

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

        public event EventHandler SelectedPageChanged;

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
    }
}
