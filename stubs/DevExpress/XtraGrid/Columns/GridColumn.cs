// Stand-in for DevExpress DevExpress.XtraGrid.Columns.GridColumn, written from this project's callers.
using System;
using System.ComponentModel;
using DevExpress.Utils;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid.Views.Base;

namespace DevExpress.XtraGrid.Columns
{
    /// <summary>A column of a grid view: the data field it shows, its caption, its place and its editor.</summary>
    public class GridColumn : Component
    {
        string fieldName = "", caption;
        bool visible;
        int visibleIndex = -1, width = 75;
        RepositoryItem columnEdit;
        readonly AppearanceObject appearanceCell = new AppearanceObject(), appearanceHeader = new AppearanceObject();
        readonly FormatInfo displayFormat = new FormatInfo();
        readonly OptionsColumn optionsColumn = new OptionsColumn();

        public GridColumn()
        {
            optionsColumn.Changed = Changed;
            appearanceCell.Changed += (s, e) => Changed();
            appearanceHeader.Changed += (s, e) => Changed();
        }

        /// <summary>Whether the column sorts by its values or by their displayed text (not read by this stand-in).</summary>
        public ColumnSortMode SortMode { get; set; }

        /// <summary>Whether the column filters by its values or by their displayed text (not read by this stand-in).</summary>
        public ColumnFilterMode FilterMode { get; set; }

        /// <summary>The view that holds the column.</summary>
        public ColumnView View { get; internal set; }

        internal void Changed() { if (View != null) View.ColumnsChanged(); }

        public string Name { get; set; }
        public string FieldName { get { return fieldName; } set { fieldName = value ?? ""; Changed(); } }
        public string Caption { get { return string.IsNullOrEmpty(caption) ? fieldName : caption; } set { caption = value; Changed(); } }
        public string ToolTip { get; set; }
        public object Tag { get; set; }

        /// <summary>A visible column has a VisibleIndex of 0 or more.</summary>
        public bool Visible
        {
            get { return visible; }
            set
            {
                if (visible == value) return;
                visible = value;
                if (value && visibleIndex < 0 && View != null) visibleIndex = View.Columns.NextVisibleIndex();
                if (!value) visibleIndex = -1;
                Changed();
            }
        }

        public int VisibleIndex
        {
            get { return visibleIndex; }
            set { visibleIndex = value < 0 ? -1 : value; visible = value >= 0; Changed(); }
        }

        public int Width { get { return width; } set { width = value; Changed(); } }
        public int MinWidth { get; set; }
        public int MaxWidth { get; set; }
        public RepositoryItem ColumnEdit { get { return columnEdit; } set { columnEdit = value; Changed(); } }
        public AppearanceObject AppearanceCell { get { return appearanceCell; } }
        public AppearanceObject AppearanceHeader { get { return appearanceHeader; } }
        public FormatInfo DisplayFormat { get { return displayFormat; } }
        public OptionsColumn OptionsColumn { get { return optionsColumn; } }
        public Data.UnboundColumnType UnboundType { get; set; }
        public FixedStyle Fixed { get; set; }
        public GridColumnSummaryItemCollection Summary { get; } = new GridColumnSummaryItemCollection();

        /// <summary>The first of Summary (made empty when there is none).</summary>
        public GridColumnSummaryItem SummaryItem
        {
            get
            {
                foreach (var s in Summary) { var c = s as GridColumnSummaryItem; if (c != null) return c; }
                var item = new GridColumnSummaryItem { FieldName = fieldName };
                Summary.Add(item);
                return item;
            }
        }
        public string UnboundExpression { get; set; }

        /// <summary>Whether the column's values come from CustomUnboundColumnData rather than the data source.</summary>
        internal bool Unbound { get { return UnboundType != Data.UnboundColumnType.Bound; } }

        public int AbsoluteIndex { get { return View == null ? -1 : View.Columns.IndexOf(this); } }

        /// <summary>Sizes the column to its caption and the text of its cells.</summary>
        public void BestFit() { var g = View as Views.Grid.GridView; if (g != null) g.BestFitColumn(this); }

        public override string ToString() { return Caption; }

        public OptionsColumnFilter OptionsFilter { get; } = new OptionsColumnFilter();

        DevExpress.Data.ColumnSortOrder sortOrder;

        /// <summary>Sorts the view's rows by this column alone (None removes the sort).</summary>
        public DevExpress.Data.ColumnSortOrder SortOrder
        {
            get { return sortOrder; }
            set
            {
                sortOrder = value;
                var g = View as Views.Grid.GridView;
                if (g == null) return;
                g.SortInfo.ClearAndAddRange(value == DevExpress.Data.ColumnSortOrder.None ? new GridColumnSortInfo[0] : new[] { new GridColumnSortInfo(this, value) }, 0);
            }
        }


        public int GroupIndex { get; set; } = -1;
        public DevExpress.XtraGrid.ColumnGroupInterval GroupInterval { get; set; }
        public DevExpress.Utils.FormatInfo GroupFormat { get; } = new DevExpress.Utils.FormatInfo();
        public string FieldNameSortGroup { get; set; }
        public Type ColumnType { get { var g = View; var p = g == null ? null : XtraEditors.ListSource.FieldsOf(g.Source.List).Find(fieldName, true); return p == null ? typeof(object) : p.PropertyType; } }

        /// <summary>Grouping is not shown by the stand-in: grouping by a column keeps its index only.</summary>
        public void Group() { GroupIndex = 0; }
        public void UnGroup() { GroupIndex = -1; }

        public OptionsColumnEditForm OptionsEditForm { get; } = new OptionsColumnEditForm();

    }
}
