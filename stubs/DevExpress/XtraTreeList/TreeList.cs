// Stand-in for DevExpress DevExpress.XtraTreeList.TreeList, written from this project's callers.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using DevExpress.XtraTreeList.Columns;
using DevExpress.XtraTreeList.Nodes;

namespace DevExpress.XtraTreeList
{
    /// <summary>A tree of the records of DataSource, each placed under the record whose KeyFieldName equals its
    /// ParentFieldName; shown in a WinForms TreeView, a node's text being its visible columns' values.</summary>
    public class TreeList : Control, ISupportInitialize
    {
        readonly TreeView tree = new TreeView { Dock = DockStyle.Fill, HideSelection = false, FullRowSelect = true };
        readonly TreeListColumnCollection columns = new TreeListColumnCollection();
        readonly List<TreeListNode> nodes = new List<TreeListNode>();
        object dataSource;
        TreeListNode focused;
        int initializing;

        public TreeList()
        {
            tree.AfterSelect += (s, e) =>
            {
                var old = focused;
                focused = e.Node == null ? null : e.Node.Tag as TreeListNode;
                if (old != focused) FocusedNodeChanged?.Invoke(this, new FocusedNodeChangedEventArgs(old, focused));
            };
            tree.DoubleClick += (s, e) => OnDoubleClick(e);
            tree.Click += (s, e) => OnClick(e);
            tree.MouseUp += (s, e) => OnMouseUp(e);
            Controls.Add(tree);
        }

        public TreeListColumnCollection Columns { get { return columns; } }
        public List<TreeListNode> Nodes { get { return nodes; } }
        public string KeyFieldName { get; set; } = "ID";
        public string ParentFieldName { get; set; } = "ParentID";
        public string PreviewFieldName { get; set; }
        public object DataSource { get { return dataSource; } set { dataSource = value; Build(); } }

        public event FocusedNodeChangedEventHandler FocusedNodeChanged;

        public object GetDataRecordByNode(TreeListNode node)
        {
            if (node == null) return null;
            var drv = node.Record as System.Data.DataRowView;
            return drv != null ? drv.Row : node.Record;
        }

        internal object ValueOf(object record, object column)
        {
            var c = column as TreeListColumn;
            return XtraEditors.ListSource.Field(record, c != null ? c.FieldName : Convert.ToString(column));
        }

        public void ExpandAll() { tree.ExpandAll(); }
        public void CollapseAll() { tree.CollapseAll(); }
        public void BestFitColumns() { }
        public void RefreshDataSource() { Build(); }

        void Build()
        {
            if (initializing > 0) return;
            nodes.Clear();
            tree.BeginUpdate();
            tree.Nodes.Clear();
            IList rows = XtraEditors.ListSource.Rows(dataSource, null);
            if (columns.Count == 0)
                foreach (PropertyDescriptor p in XtraEditors.ListSource.FieldsOf(rows))
                    if (p.Name != KeyFieldName && p.Name != ParentFieldName) columns.Add(new TreeListColumn { FieldName = p.Name, Visible = true, VisibleIndex = columns.Count });
            var byKey = new Dictionary<string, TreeListNode>();
            var all = new List<TreeListNode>();
            int id = 0;
            foreach (object r in rows)
            {
                var n = new TreeListNode(this, r, null, id++);
                all.Add(n);
                string key = Convert.ToString(XtraEditors.ListSource.Field(r, KeyFieldName));
                if (!byKey.ContainsKey(key)) byKey[key] = n;
            }
            foreach (var n in all)
            {
                string parent = Convert.ToString(XtraEditors.ListSource.Field(n.Record, ParentFieldName));
                TreeListNode p;
                if (parent != "" && byKey.TryGetValue(parent, out p) && p != n)
                {
                    n.ParentNode = p;
                    p.Nodes.Add(n);
                }
                else nodes.Add(n);
            }
            foreach (var n in nodes) tree.Nodes.Add(Show(n));
            tree.EndUpdate();
        }

        TreeNode Show(TreeListNode n)
        {
            var shown = new List<TreeListColumn>();
            foreach (var c in columns) if (c.Visible) shown.Add(c);
            shown.Sort((a, b) => a.VisibleIndex.CompareTo(b.VisibleIndex));
            var parts = new List<string>();
            foreach (var c in shown) parts.Add(Convert.ToString(ValueOf(n.Record, c)));
            var view = new TreeNode(string.Join("  |  ", parts)) { Tag = n };
            n.View = view;
            foreach (var child in n.Nodes) view.Nodes.Add(Show(child));
            return view;
        }

        public void BeginInit() { initializing++; }

        public void EndInit()
        {
            if (initializing > 0) initializing--;
            if (dataSource != null) Build();
        }
    }
}
