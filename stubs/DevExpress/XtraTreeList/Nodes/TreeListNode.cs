// Stand-in for DevExpress DevExpress.XtraTreeList.Nodes.TreeListNode, written from this project's callers.
using System.Collections.Generic;

namespace DevExpress.XtraTreeList.Nodes
{
    /// <summary>A node of a TreeList: one data record with its child nodes.</summary>
    public class TreeListNode
    {
        internal TreeListNode(TreeList owner, object record, TreeListNode parent, int id)
        {
            TreeList = owner; Record = record; ParentNode = parent; Id = id;
        }

        internal object Record { get; private set; }
        internal System.Windows.Forms.TreeNode View { get; set; }

        public TreeList TreeList { get; private set; }
        public TreeListNode ParentNode { get; internal set; }
        public int Id { get; private set; }
        public List<TreeListNode> Nodes { get; } = new List<TreeListNode>();
        public object Tag { get; set; }

        public bool Expanded
        {
            get { return View != null && View.IsExpanded; }
            set { if (View != null) { if (value) View.Expand(); else View.Collapse(); } }
        }

        public object GetValue(object column) { return TreeList.ValueOf(Record, column); }

        internal string GetDisplayText(object column) { return System.Convert.ToString(GetValue(column)); }
    }
}
