// Stand-in for DevExpress DevExpress.XtraTreeList.CustomDrawNodeCellEventArgs, written from this project's callers.
using System;
using DevExpress.XtraTreeList.Columns;
using DevExpress.XtraTreeList.Nodes;

namespace DevExpress.XtraTreeList
{
    public class CustomDrawNodeCellEventArgs : EventArgs
    {
        public CustomDrawNodeCellEventArgs(TreeListNode node, TreeListColumn column, object cellValue, DevExpress.Utils.AppearanceObject appearance)
        { Node = node; Column = column; CellValue = cellValue; Appearance = appearance; }
        public TreeListNode Node { get; private set; }
        public TreeListColumn Column { get; private set; }
        public object CellValue { get; private set; }
        public DevExpress.Utils.AppearanceObject Appearance { get; private set; }
    }
}
