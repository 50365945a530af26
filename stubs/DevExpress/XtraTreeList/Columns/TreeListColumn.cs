// Stand-in for DevExpress DevExpress.XtraTreeList.Columns.TreeListColumn, written from this project's callers.
using System.ComponentModel;

namespace DevExpress.XtraTreeList.Columns
{
    /// <summary>A column of a TreeList: the data field its nodes show.</summary>
    public class TreeListColumn : Component
    {
        string caption;
        public string Name { get; set; }
        public string FieldName { get; set; } = "";
        public string Caption { get { return string.IsNullOrEmpty(caption) ? FieldName : caption; } set { caption = value; } }
        public bool Visible { get; set; }
        public int VisibleIndex { get { return Visible ? visibleIndex : -1; } set { visibleIndex = value; Visible = value >= 0; } }
        int visibleIndex = -1;
        public int Width { get; set; } = 75;
        public TreeListOptionsColumn OptionsColumn { get; } = new TreeListOptionsColumn();
        public bool AllNodesSummary { get; set; }

    }
}
