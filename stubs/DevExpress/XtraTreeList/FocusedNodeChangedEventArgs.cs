// Stand-in for DevExpress DevExpress.XtraTreeList.FocusedNodeChangedEventArgs, written from this project's callers.
using System;
using DevExpress.XtraTreeList.Nodes;

namespace DevExpress.XtraTreeList
{
    public class FocusedNodeChangedEventArgs : EventArgs
    {
        public FocusedNodeChangedEventArgs(TreeListNode oldNode, TreeListNode node) { Node = node; }
        public TreeListNode Node { get; private set; }
    }
}
