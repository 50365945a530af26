// Stand-in for DevExpress DevExpress.XtraVerticalGrid.VGridControl, written from this project's callers.
using System;
using System.ComponentModel;
using System.Windows.Forms;
using DevExpress.XtraVerticalGrid.Rows;

namespace DevExpress.XtraVerticalGrid
{
    /// <summary>A record shown vertically: one line per row, its caption and the value of its field in the first
    /// record of DataSource (or the row's own Value); categories show as caption lines. A two-column DataGridView.</summary>
    public class VGridControl : Control, ISupportInitialize
    {
        readonly DataGridView table = new DataGridView { Dock = DockStyle.Fill, ReadOnly = true, AllowUserToAddRows = false, AllowUserToDeleteRows = false, RowHeadersVisible = false, ColumnHeadersVisible = false, AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill, BackgroundColor = System.Drawing.SystemColors.Window };
        readonly VGridRows rows;
        object dataSource;

        public VGridControl()
        {
            rows = new VGridRows(this);
            table.Columns.Add("caption", "");
            table.Columns.Add("value", "");
            Controls.Add(table);
        }

        public VGridRows Rows { get { return rows; } }
        public object DataSource { get { return dataSource; } set { dataSource = value; Build(); } }
        public LayoutViewStyle LayoutStyle { get; set; }
        public int RecordWidth { get; set; }
        public int RowHeaderWidth { get; set; }
        public VGridOptionsView OptionsView { get; } = new VGridOptionsView();

        internal void Build()
        {
            table.Rows.Clear();
            var list = XtraEditors.ListSource.Rows(dataSource, null);
            object record = list.Count > 0 ? list[0] : null;
            foreach (var r in rows) Add(r, record, "");
        }

        void Add(BaseRow r, object record, string indent)
        {
            if (!r.Visible) return;
            object value = r is CategoryRow ? null : !string.IsNullOrEmpty(r.Properties.FieldName) && record != null ? XtraEditors.ListSource.Field(record, r.Properties.FieldName) : r.Properties.Value;
            int i = table.Rows.Add(indent + (r.Properties.Caption ?? r.Properties.FieldName), value);
            if (r is CategoryRow) table.Rows[i].DefaultCellStyle.Font = new System.Drawing.Font(Font, System.Drawing.FontStyle.Bold);
            foreach (var c in r.ChildRows) Add(c, record, indent + "   ");
        }

        public void BeginInit() { }
        public void EndInit() { Build(); }
    }
}
