// Stand-in for DevExpress DevExpress.XtraNavBar.NavBarControl, written from this project's callers.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.Utils;

namespace DevExpress.XtraNavBar
{
    /// <summary>A navigation bar: groups and their item links shown as a WinForms TreeView; clicking a link
    /// raises its item's LinkClicked.</summary>
    public class NavBarControl : Control, ISupportInitialize
    {
        readonly TreeView tree = new TreeView { Dock = DockStyle.Fill, ShowLines = false, ShowRootLines = false, FullRowSelect = true, HideSelection = false };
        readonly NavBarGroupCollection groups;
        readonly NavItemCollection items;
        readonly ImageList treeImages = new ImageList();
        int initializing;

        public NavBarControl()
        {
            groups = new NavBarGroupCollection(this);
            items = new NavItemCollection(this);
            tree.ImageList = treeImages;
            tree.NodeMouseClick += (s, e) =>
            {
                var link = e.Node.Tag as NavBarItemLink;
                if (link != null && e.Button == MouseButtons.Left && link.Item != null) link.Item.RaiseLinkClicked(link);
            };
            tree.MouseUp += (s, e) => OnMouseUp(e);
            tree.MouseDown += (s, e) => OnMouseDown(e);
            Controls.Add(tree);
        }

        public NavBarGroupCollection Groups { get { return groups; } }
        public NavItemCollection Items { get { return items; } }
        public NavBarGroup ActiveGroup { get; set; }
        public string ContentButtonHint { get; set; }
        public object LargeImages { get; set; }
        public object SmallImages { get; set; }
        public NavBarViewKind PaintStyleKind { get; set; }
        public NavPaneOptions OptionsNavPane { get; } = new NavPaneOptions();

        /// <summary>The group or link at a point of this control.</summary>
        public NavBarHitInfo CalcHitInfo(Point point)
        {
            var node = tree.GetNodeAt(point);
            if (node == null) return new NavBarHitInfo(null, null);
            var link = node.Tag as NavBarItemLink;
            return link != null ? new NavBarHitInfo(link.Group, link) : new NavBarHitInfo(node.Tag as NavBarGroup, null);
        }

        internal void Build()
        {
            if (initializing > 0) return;
            tree.BeginUpdate();
            tree.Nodes.Clear();
            treeImages.Images.Clear();
            foreach (var g in groups)
            {
                var gn = new TreeNode(g.Caption) { Tag = g, ToolTipText = g.Hint, NodeFont = new Font(Font, FontStyle.Bold) };
                foreach (var link in g.ItemLinks)
                {
                    var item = link.Item;
                    var n = new TreeNode(item == null ? "" : item.Caption) { Tag = link, ToolTipText = item == null ? null : item.Hint };
                    Image img = item == null ? null : item.SmallImage ?? ImageCollection.GetImage(SmallImages, item.ImageOptions.SmallImageIndex);
                    if (img != null)
                    {
                        treeImages.Images.Add(img);
                        n.ImageIndex = n.SelectedImageIndex = treeImages.Images.Count - 1;
                    }
                    gn.Nodes.Add(n);
                }
                tree.Nodes.Add(gn);
                if (g.Expanded || g == ActiveGroup) gn.Expand();
            }
            tree.ImageList = treeImages.Images.Count > 0 ? treeImages : null;
            tree.EndUpdate();
        }

        public void BeginInit() { initializing++; }

        public void EndInit()
        {
            if (initializing > 0) initializing--;
            Build();
        }
    }
}
