// Stand-in for DevExpress DevExpress.XtraGrid.Views.Grid.GridView, written from this project's callers.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Base;

namespace DevExpress.XtraGrid.Views.Grid
{
    /// <summary>The table view of a GridControl: the grid's DataGridView shows the columns and rows, and
    /// the options, appearances and style events of this view set how.</summary>
    public class GridView : ColumnView
    {
        readonly GridOptionsView optionsView = new GridOptionsView();
        readonly GridOptionsBehavior optionsBehavior = new GridOptionsBehavior();
        readonly GridOptionsSelection optionsSelection = new GridOptionsSelection();
        readonly GridOptionsPrint optionsPrint = new GridOptionsPrint();
        readonly GridViewAppearances appearance = new GridViewAppearances();

        public GridView()
        {
            optionsView.Changed = optionsBehavior.Changed = optionsSelection.Changed = appearance.Changed = () => { if (Table != null) ConfigureTable(Table); };
        }

        public GridView(GridControl ownerGrid) : this() { GridControl = ownerGrid; }

        public GridOptionsView OptionsView { get { return optionsView; } }
        public GridOptionsBehavior OptionsBehavior { get { return optionsBehavior; } }
        public GridOptionsSelection OptionsSelection { get { return optionsSelection; } }
        public GridOptionsPrint OptionsPrint { get { return optionsPrint; } }
        public GridViewAppearances Appearance { get { return appearance; } }

        public XtraEditors.Controls.BorderStyles BorderStyle { get; set; }

        internal override bool AutoPopulate { get { return optionsBehavior.AutoPopulateColumns; } }

        internal override void ConfigureTable(DataGridView t)
        {
            t.ReadOnly = !optionsBehavior.Editable || optionsBehavior.ReadOnly;
            t.AllowUserToAddRows = false;
            t.AllowUserToDeleteRows = false;
            t.MultiSelect = optionsSelection.MultiSelect;
            t.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            t.RowHeadersVisible = optionsView.ShowIndicator;
            t.ColumnHeadersVisible = optionsView.ShowColumnHeaders;
            t.AutoSizeColumnsMode = optionsView.ColumnAutoWidth ? DataGridViewAutoSizeColumnsMode.Fill : DataGridViewAutoSizeColumnsMode.None;
            appearance.Row.ApplyTo(t.RowsDefaultCellStyle);
            appearance.HeaderPanel.ApplyTo(t.ColumnHeadersDefaultCellStyle);
            if (optionsView.EnableAppearanceOddRow) appearance.OddRow.ApplyTo(t.AlternatingRowsDefaultCellStyle);
            if (!appearance.FocusedRow.BackColor.IsEmpty) t.DefaultCellStyle.SelectionBackColor = appearance.FocusedRow.BackColor;
            if (!appearance.FocusedRow.ForeColor.IsEmpty) t.DefaultCellStyle.SelectionForeColor = appearance.FocusedRow.ForeColor;
        }

        /// <summary>Gives a cell its text (DisplayFormat, lookups, CustomColumnDisplayText) and its colours (RowStyle, RowCellStyle).</summary>
        internal void FormatCell(DataGridViewCellFormattingEventArgs e)
        {
            var t = Table;
            if (t == null || e.RowIndex < 0 || e.ColumnIndex < 0) return;
            var column = t.Columns[e.ColumnIndex].Tag as GridColumn;
            if (column == null) return;
            object value = GetRowCellValue(e.RowIndex, column);
            if (!(t.Columns[e.ColumnIndex] is DataGridViewCheckBoxColumn))
            {
                e.Value = DisplayTextOf(e.RowIndex, column, value);
                e.FormattingApplied = true;
            }
            if (RowStyle == null && RowCellStyle == null) return;
            var look = new AppearanceObject();
            if (RowStyle != null) RowStyle(this, new RowStyleEventArgs(e.RowIndex, look));
            if (RowCellStyle != null) RowCellStyle(this, new RowCellStyleEventArgs(e.RowIndex, column, value, look));
            look.ApplyTo(e.CellStyle);
            if (!look.BackColor.IsEmpty) e.CellStyle.SelectionBackColor = ControlPaint.Dark(look.BackColor, 0.1f);
        }

        internal void BestFitColumn(GridColumn column)
        {
            var t = Table;
            int width = TextRenderer.MeasureText(column.Caption ?? "", t != null ? t.ColumnHeadersDefaultCellStyle.Font ?? t.Font : Control.DefaultFont).Width + 16;
            Font font = t != null ? t.Font : Control.DefaultFont;
            for (int i = 0; i < RowCount; i++)
                width = Math.Max(width, TextRenderer.MeasureText(GetRowCellDisplayText(i, column) ?? "", font).Width + 10);
            column.Width = width;
        }

        public void BestFitColumns()
        {
            BeginUpdate();
            foreach (var c in Columns) if (c.Visible) BestFitColumn(c);
            EndUpdate();
        }

        /// <summary>The shown columns and the text of each shown row, as exports write them.</summary>
        internal void GetTable(out List<string> headers, out List<object[]> rows)
        {
            var shown = new List<GridColumn>();
            foreach (var c in Columns) if (c.Visible) shown.Add(c);
            shown.Sort((a, b) => a.VisibleIndex.CompareTo(b.VisibleIndex));
            headers = new List<string>();
            foreach (var c in shown) headers.Add(c.Caption);
            rows = new List<object[]>();
            for (int r = 0; r < RowCount; r++)
            {
                var cells = new object[shown.Count];
                for (int i = 0; i < shown.Count; i++)
                {
                    object v = GetRowCellValue(r, shown[i]);
                    bool plain = shown[i].ColumnEdit == null && string.IsNullOrEmpty(shown[i].DisplayFormat.FormatString) && !HasCustomDisplayText;
                    cells[i] = plain && !(v is DBNull) ? v : GetRowCellDisplayText(r, shown[i]);
                }
                rows.Add(cells);
            }
        }

        public void ExportToXlsx(string filePath) { Export.TableWriter.Write(this, filePath, "xlsx"); }
        public void ExportToXlsx(string filePath, XtraPrinting.XlsxExportOptions options) { Export.TableWriter.Write(this, filePath, "xlsx"); }
        public void ExportToXls(string filePath) { Export.TableWriter.Write(this, filePath, "xls"); }
        public void ExportToXls(string filePath, XtraPrinting.XlsExportOptions options) { Export.TableWriter.Write(this, filePath, "xls"); }

        public event RowStyleEventHandler RowStyle;
        public event RowCellStyleEventHandler RowCellStyle;
    }
}
