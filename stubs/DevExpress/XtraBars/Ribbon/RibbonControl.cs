// Stand-in for DevExpress DevExpress.XtraBars.Ribbon.RibbonControl, written from this project's callers.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DevExpress.XtraBars.Ribbon
{
    /// <summary>A ribbon: a tab per page, each showing its groups' items as ToolStrip buttons, with the quick
    /// access toolbar and the application menu above. Clicking a button raises the item's ItemClick and this
    /// ribbon's ItemClick.</summary>
    public class RibbonControl : Control, ISupportInitialize
    {
        public XtraEditors.Repository.RepositoryItemCollection RepositoryItems { get; } = new XtraEditors.Repository.RepositoryItemCollection();

        readonly BarItems items;
        readonly RibbonPageCollection pages;
        readonly RibbonPageCategoryCollection pageCategories;
        readonly RibbonQuickAccessToolbar toolbar;
        readonly TabControl tabs = new TabControl { Dock = DockStyle.Fill };
        readonly ToolStrip top = new ToolStrip { Dock = DockStyle.Top, GripStyle = ToolStripGripStyle.Hidden, RenderMode = ToolStripRenderMode.System };
        int initializing;
        bool building;

        /// <summary>The height that shows the quick-access strip, the page tabs and a page's buttons whole.</summary>
        const int PageHeight = 120;

        public RibbonControl()
        {
            items = new BarItems(this);
            Manager = new RibbonBarManager(this);
            pages = new RibbonPageCollection(this);
            pageCategories = new RibbonPageCategoryCollection(this);
            toolbar = new RibbonQuickAccessToolbar(this);
            ExpandCollapseItem = new BarButtonItem();
            SearchEditItem = new BarEditItem();
            Controls.Add(tabs);
            Controls.Add(top);
            Dock = DockStyle.Top;
            Height = PageHeight;
            tabs.SelectedIndexChanged += (s, e) => { if (!building) SelectedPageChanged?.Invoke(this, EventArgs.Empty); };
            tabs.Selecting += (s, e) =>
            {
                if (building || SelectedPageChanging == null) return;
                var args = new RibbonPageChangingEventArgs(e.TabPage == null ? null : e.TabPage.Tag as RibbonPage);
                SelectedPageChanging(this, args);
                e.Cancel = args.Cancel;
            };
        }

        public BarItems Items { get { return items; } }
        public RibbonPageCollection Pages { get { return pages; } }
        public RibbonPageCategoryCollection PageCategories { get { return pageCategories; } }
        public BarManagerCategoryCollection Categories { get; } = new BarManagerCategoryCollection();
        public RibbonQuickAccessToolbar Toolbar { get { return toolbar; } }
        /// <summary>The items shown beside the page tabs: here, on the top strip after the quick-access toolbar.</summary>
        public BarItemLinkCollection PageHeaderItemLinks { get; } = new BarItemLinkCollection();
        public RibbonMdiMergeStyle MdiMergeStyle { get; set; }
        public BarButtonItem ExpandCollapseItem { get; private set; }
        public BarEditItem SearchEditItem { get; private set; }
        public BarItemImageOptions ApplicationButtonImageOptions { get; } = new BarItemImageOptions();
        public object ApplicationButtonDropDownControl { get; set; }
        public int MaxItemId { get; set; }
        public RibbonPageCategoryAlignment PageCategoryAlignment { get; set; }
        public RibbonControlStyle RibbonStyle { get; set; }
        public object Images { get; set; }
        public object LargeImages { get; set; }
        public RibbonStatusBar StatusBar { get; set; }
        public int MergeOrder { get; set; }
        public Image ApplicationIcon { get; set; }
        public string ApplicationCaption { get; set; }

        public event ItemClickEventHandler ItemClick;
        public event EventHandler SelectedPageChanged;
        public event RibbonPageChangingEventHandler SelectedPageChanging;
        public event RibbonMergeEventHandler BeforeUnMerge;

        /// <summary>The manager that is the sender of ItemClick.</summary>
        public RibbonBarManager Manager { get; private set; }

        internal void RaiseItemClick(ItemClickEventArgs e)
        {
            Manager.PressedLink = e.Link ?? new BarItemLink(e.Item);
            ItemClick?.Invoke(Manager, e);
        }

        /// <summary>The pages in the order they show: the ribbon's own, then those of visible categories.</summary>
        System.Collections.Generic.List<RibbonPage> ShownPages()
        {
            var list = new System.Collections.Generic.List<RibbonPage>();
            foreach (var p in pages) if (p.Visible) list.Add(p);
            foreach (var c in pageCategories) if (c.Visible) foreach (var p in c.Pages) if (p.Visible) list.Add(p);
            return list;
        }

        public RibbonPage SelectedPage
        {
            get { return tabs.SelectedTab == null ? null : tabs.SelectedTab.Tag as RibbonPage; }
            set
            {
                foreach (TabPage t in tabs.TabPages) if (t.Tag == value) { tabs.SelectedTab = t; return; }
            }
        }

        /// <summary>Shows the pages, groups and quick access items again.</summary>
        internal void Build()
        {
            if (initializing > 0 || building) return;
            building = true;
            try
            {
                RibbonPage selected = SelectedPage;
                SuspendLayout();
                top.Items.Clear();
                var menu = ApplicationButtonDropDownControl as PopupMenu;
                if (menu != null)
                {
                    var app = new ToolStripDropDownButton { Text = "☰", Image = ApplicationButtonImageOptions.Image, ShowDropDownArrow = false };
                    BarRenderer.Fill(app.DropDownItems, menu.ItemLinks, Images, LargeImages, true, false);
                    top.Items.Add(app);
                }
                BarRenderer.Fill(top.Items, toolbar.ItemLinks, Images, LargeImages, false, false);
                BarRenderer.Fill(top.Items, PageHeaderItemLinks, Images, LargeImages, false, false);
                top.Visible = top.Items.Count > 0;
                foreach (TabPage old in tabs.TabPages) foreach (Control c in old.Controls) c.Dispose();
                tabs.TabPages.Clear();
                foreach (var page in ShownPages())
                {
                    var tab = new TabPage(page.Text) { Tag = page };
                    var strip = new ToolStrip { Dock = DockStyle.Fill, GripStyle = ToolStripGripStyle.Hidden, ImageScalingSize = new Size(32, 32), AutoSize = false, RenderMode = ToolStripRenderMode.System };
                    foreach (var group in page.Groups)
                    {
                        if (!group.Visible) continue;
                        if (strip.Items.Count > 0) strip.Items.Add(new ToolStripSeparator());
                        BarRenderer.Fill(strip.Items, group.ItemLinks, Images, LargeImages, false, true);
                    }
                    tab.Controls.Add(strip);
                    tabs.TabPages.Add(tab);
                }
                if (selected != null) SelectedPage = selected;
                // As the real ribbon, a page shows whole whatever smaller height the designer wrote.
                if (tabs.TabPages.Count > 0 && Height < PageHeight) Height = PageHeight;
                ResumeLayout();
            }
            finally { building = false; }
        }

        protected override void OnHandleCreated(EventArgs e)
        {
            base.OnHandleCreated(e);
            Build();
        }

        public void BeginInit() { initializing++; }

        public void EndInit()
        {
            if (initializing > 0) initializing--;
            Build();
        }

        readonly System.Collections.Generic.Dictionary<Control, PopupMenu> contextMenus = new System.Collections.Generic.Dictionary<Control, PopupMenu>();

        /// <summary>Shows the menu when the control is right-clicked.</summary>
        public void SetPopupContextMenu(Control control, PopupMenu menu)
        {
            if (control == null) return;
            if (!contextMenus.ContainsKey(control)) control.MouseUp += (s, e) =>
            {
                PopupMenu m;
                if (e.Button == MouseButtons.Right && contextMenus.TryGetValue(control, out m) && m != null) m.ShowPopup(control.PointToScreen(e.Location));
            };
            contextMenus[control] = menu;
        }

    }
}
