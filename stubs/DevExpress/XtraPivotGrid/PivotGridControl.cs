// Stand-in for DevExpress DevExpress.XtraPivotGrid.PivotGridControl, written from this project's callers.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.Utils;

namespace DevExpress.XtraPivotGrid
{
    /// <summary>A cross-tab of DataSource: one row per distinct value set of the row-area fields, one column per
    /// distinct value set of the column-area fields and data field, each cell the summary (SummaryType) of the
    /// data field over the records that fall in it, with grand totals. Shown in a WinForms DataGridView.</summary>
    public class PivotGridControl : Control, ISupportInitialize
    {
        internal sealed class Cell
        {
            public PivotGridControl Owner;
            public PivotGridField DataField;
            public object Value;
            public int RowIndex, ColumnIndex;
            public List<object> Records;
            public bool Total;
        }

        readonly DataGridView table = new DataGridView();
        readonly PivotGridFieldCollection fields = new PivotGridFieldCollection();
        Cell[,] cells = new Cell[0, 0];
        object dataSource;
        int initializing;

        public PivotGridControl()
        {
            table.Dock = DockStyle.Fill;
            table.ReadOnly = true;
            table.AllowUserToAddRows = false;
            table.AllowUserToDeleteRows = false;
            table.RowHeadersVisible = false;
            table.BackgroundColor = SystemColors.Window;
            table.SelectionMode = DataGridViewSelectionMode.CellSelect;
            table.CellFormatting += FormatCell;
            table.CellDoubleClick += (s, e) => { var c = CellAt(e.RowIndex, e.ColumnIndex); if (c != null) CellDoubleClick?.Invoke(this, new PivotCellEventArgs(c)); };
            table.CellClick += (s, e) => { var c = CellAt(e.RowIndex, e.ColumnIndex); if (c != null) CellClick?.Invoke(this, new PivotCellEventArgs(c)); };
            table.CurrentCellChanged += (s, e) => FocusedCellChanged?.Invoke(this, EventArgs.Empty);
            Controls.Add(table);
            Cells = new PivotGridCells(this);
        }

        public object DataSource { get { return dataSource; } set { dataSource = value; RefreshData(); } }
        public PivotGridFieldCollection Fields { get { return fields; } }
        public PivotGridOptionsView OptionsView { get; } = new PivotGridOptionsView();
        public PivotGridCells Cells { get; private set; }

        public event PivotCustomDrawCellEventHandler CustomDrawCell;
        public event PivotCellDisplayTextEventHandler CustomCellDisplayText;
        public event PivotCellEventHandler CellDoubleClick;
        internal event PivotCellEventHandler CellClick;
        public event EventHandler FocusedCellChanged;
        public event PivotFieldDisplayTextEventHandler FieldValueDisplayText;
        public event PivotCellValueEventHandler CustomCellValue;

        List<List<object>> shownRows = new List<List<object>>(), shownColumns = new List<List<object>>();

        internal PivotGridField LastRowField { get; private set; }

        public object MenuManager { get; set; }

        /// <summary>The value of a row or column field at an index of the shown rows or columns.</summary>
        public object GetFieldValue(PivotGridField field, int lastLevelIndex)
        {
            if (field == null) return null;
            var list = field.Area == PivotArea.ColumnArea ? shownColumns : shownRows;
            return lastLevelIndex >= 0 && lastLevelIndex < list.Count && list[lastLevelIndex].Count > 0 ? XtraEditors.ListSource.Field(list[lastLevelIndex][0], field.FieldName) : null;
        }

        void Shown(out List<string> headers, out List<object[]> rows)
        {
            headers = new List<string>();
            foreach (DataGridViewColumn c in table.Columns) headers.Add(c.HeaderText);
            rows = new List<object[]>();
            foreach (DataGridViewRow r in table.Rows)
            {
                var cells = new object[table.Columns.Count];
                for (int i = 0; i < cells.Length; i++) cells[i] = r.Cells[i].FormattedValue;
                rows.Add(cells);
            }
        }

        public void ExportToXlsx(string filePath) { List<string> h; List<object[]> r; Shown(out h, out r); Export.TableWriter.Write(h, r, filePath, "xlsx"); }
        public void ExportToXlsx(string filePath, XtraPrinting.XlsxExportOptions options) { ExportToXlsx(filePath); }
        public void ExportToXls(string filePath) { List<string> h; List<object[]> r; Shown(out h, out r); Export.TableWriter.Write(h, r, filePath, "xls"); }
        public event PivotCustomAppearanceEventHandler CustomAppearance;

        public PivotGridGroupCollection Groups { get; } = new PivotGridGroupCollection();
        public PivotGridOptionsOLAP OptionsOLAP { get; } = new PivotGridOptionsOLAP();
        public PivotGridFormatRuleCollection FormatRules { get; } = new PivotGridFormatRuleCollection();

        string ValueText(PivotGridField f, object value, bool isColumn)
        {
            string text = f.ValueFormat.GetDisplayText(value);
            if (FieldValueDisplayText == null) return text;
            var e = new PivotFieldDisplayTextEventArgs(f, value, text, isColumn);
            FieldValueDisplayText(this, e);
            return e.DisplayText;
        }

        public void ExpandAll() { }
        public void CollapseAll() { }

        internal Cell CellAt(int row, int col)
        {
            return row >= 0 && col >= 0 && row < cells.GetLength(0) && col < cells.GetLength(1) ? cells[row, col] : null;
        }

        /// <summary>The focused data cell: the table's current cell when it is one, else the first data cell of its
        /// row (of the first row when there is none), as a pivot grid keeps its focus on a data cell, the top left one
        /// until the user moves it.</summary>
        internal Cell FocusedCell()
        {
            var c = table.CurrentCell;
            int row = c == null ? 0 : c.RowIndex;
            var cell = c == null ? null : CellAt(row, c.ColumnIndex);
            for (int col = 0; cell == null && col < cells.GetLength(1); col++) cell = CellAt(row, col);
            return cell;
        }

        IList Records() { return XtraEditors.ListSource.Rows(dataSource, null); }

        internal PivotDrillDownDataSource DrillDown(Cell cell)
        {
            return new PivotDrillDownDataSource(cell.Records ?? new List<object>(), XtraEditors.ListSource.FieldsOf(Records()));
        }

        List<PivotGridField> InArea(PivotArea area)
        {
            return fields.Where(f => f.Visible && f.Area == area).OrderBy(f => f.AreaIndex).ToList();
        }

        static object Key(object record, List<PivotGridField> group)
        {
            return string.Join("\u0001", group.Select(f => Convert.ToString(XtraEditors.ListSource.Field(record, f.FieldName))));
        }

        static object Summary(PivotGridField f, List<object> records)
        {
            var values = records.Select(r => XtraEditors.ListSource.Field(r, f.FieldName)).Where(v => v != null && !(v is DBNull)).ToList();
            if (f.SummaryType == DevExpress.Data.PivotGrid.PivotSummaryType.Count) return values.Count;
            var nums = new List<decimal>();
            foreach (var v in values) { try { nums.Add(Convert.ToDecimal(v)); } catch (Exception) { } }
            if (nums.Count == 0) return f.SummaryType == DevExpress.Data.PivotGrid.PivotSummaryType.Sum ? (object)0m : null;
            switch (f.SummaryType)
            {
                case DevExpress.Data.PivotGrid.PivotSummaryType.Min: return nums.Min();
                case DevExpress.Data.PivotGrid.PivotSummaryType.Max: return nums.Max();
                case DevExpress.Data.PivotGrid.PivotSummaryType.Average: return nums.Average();
                default: return nums.Sum();
            }
        }

        /// <summary>Computes the cross-tab again from the data source.</summary>
        public void RefreshData()
        {
            if (initializing > 0) return;
            var records = Records().Cast<object>().ToList();
            var rowFields = InArea(PivotArea.RowArea);
            var colFields = InArea(PivotArea.ColumnArea);
            var dataFields = InArea(PivotArea.DataArea);
            Func<List<PivotGridField>, List<List<object>>> groups = g =>
            {
                var list = records.GroupBy(r => Key(r, g)).Select(x => x.ToList()).ToList();
                IOrderedEnumerable<List<object>> sorted = null;
                foreach (var f in g)
                {
                    var field = f;
                    Func<List<object>, object> by = x => XtraEditors.ListSource.Field(x[0], field.FieldName);
                    var cmp = Comparer<object>.Create(Compare);
                    sorted = sorted == null
                        ? (f.SortOrder == PivotSortOrder.Descending ? list.OrderByDescending(by, cmp) : list.OrderBy(by, cmp))
                        : (f.SortOrder == PivotSortOrder.Descending ? sorted.ThenByDescending(by, cmp) : sorted.ThenBy(by, cmp));
                }
                return sorted == null ? list : sorted.ToList();
            };
            var rowGroups = rowFields.Count > 0 ? groups(rowFields) : new List<List<object>> { records };
            var colGroups = colFields.Count > 0 ? groups(colFields) : new List<List<object>> { records };
            shownRows = rowGroups; shownColumns = colGroups; LastRowField = rowFields.LastOrDefault();
            bool rowTotal = OptionsView.ShowRowGrandTotals && rowFields.Count > 0;
            bool colTotal = OptionsView.ShowColumnGrandTotals && colFields.Count > 0;

            table.SuspendLayout();
            table.Columns.Clear();
            table.Rows.Clear();
            foreach (var f in rowFields) table.Columns.Add(f.Name ?? f.FieldName, f.Caption);
            var colDefs = new List<Tuple<List<object>, PivotGridField, bool>>();
            foreach (var g in colGroups)
                foreach (var d in dataFields)
                {
                    string head = colFields.Count == 0 ? d.Caption : string.Join(" | ", colFields.Select(f => ValueText(f, XtraEditors.ListSource.Field(g[0], f.FieldName), true)));
                    if (colFields.Count > 0 && dataFields.Count > 1) head += " - " + d.Caption;
                    table.Columns.Add("c" + table.Columns.Count, head);
                    colDefs.Add(Tuple.Create(g, d, false));
                }
            if (colTotal)
                foreach (var d in dataFields)
                {
                    table.Columns.Add("t" + table.Columns.Count, dataFields.Count > 1 ? "Grand Total - " + d.Caption : "Grand Total");
                    colDefs.Add(Tuple.Create(records, d, true));
                }
            foreach (DataGridViewColumn c in table.Columns) c.SortMode = DataGridViewColumnSortMode.NotSortable;
            int rowCount = rowGroups.Count + (rowTotal ? 1 : 0);
            cells = new Cell[rowCount, table.Columns.Count];
            for (int r = 0; r < rowCount; r++)
            {
                bool totalRow = r >= rowGroups.Count;
                var rowRecords = totalRow ? records : rowGroups[r];
                var values = new object[table.Columns.Count];
                for (int i = 0; i < rowFields.Count; i++)
                    values[i] = totalRow ? (i == 0 ? "Grand Total" : "") : ValueText(rowFields[i], XtraEditors.ListSource.Field(rowRecords[0], rowFields[i].FieldName), false);
                for (int c = 0; c < colDefs.Count; c++)
                {
                    var inCell = colDefs[c].Item3 ? rowRecords : rowRecords.Intersect(colDefs[c].Item1).ToList();
                    var cell = new Cell { Owner = this, DataField = colDefs[c].Item2, Records = inCell, RowIndex = r, ColumnIndex = c, Total = totalRow || colDefs[c].Item3 };
                    cell.Value = inCell.Count == 0 ? null : Summary(cell.DataField, inCell);
                    if (CustomCellValue != null)
                    {
                        var args = new PivotCellValueEventArgs(cell);
                        CustomCellValue(this, args);
                        cell.Value = args.Value;
                    }
                    cells[r, rowFields.Count + c] = cell;
                    values[rowFields.Count + c] = cell.Value;
                }
                table.Rows.Add(values);
            }
            table.ResumeLayout();
        }

        static int Compare(object a, object b)
        {
            if (a is DBNull) a = null;
            if (b is DBNull) b = null;
            if (a == null || b == null) return a == null ? (b == null ? 0 : -1) : 1;
            var ca = a as IComparable;
            if (ca != null && a.GetType() == b.GetType()) return ca.CompareTo(b);
            return string.Compare(Convert.ToString(a), Convert.ToString(b), StringComparison.CurrentCulture);
        }

        void FormatCell(object sender, DataGridViewCellFormattingEventArgs e)
        {
            var cell = CellAt(e.RowIndex, e.ColumnIndex);
            if (cell == null) return;
            var format = cell.Total ? cell.DataField.TotalCellFormat : cell.DataField.CellFormat;
            string text = format.GetDisplayText(cell.Value);
            if (CustomCellDisplayText != null)
            {
                var args = new PivotCellDisplayTextEventArgs(cell, text);
                CustomCellDisplayText(this, args);
                text = args.DisplayText;
            }
            e.Value = text;
            e.FormattingApplied = true;
            e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleRight;
            var look = new AppearanceObject();
            foreach (var rule in FormatRules)
                if (rule.Rule != null && (rule.Measure == null || rule.Measure == cell.DataField)
                    && (cell.Total ? rule.Settings.ApplyToTotalCell || rule.Settings.ApplyToGrandTotalCell : rule.Settings.ApplyToCell)
                    && rule.Rule.Matches(cell.Value, cell.Records != null && cell.Records.Count > 0 ? cell.Records[0] : null))
                    look.Assign(rule.Rule.Look);
            if (CustomAppearance != null) CustomAppearance(this, new PivotCustomAppearanceEventArgs(cell, look));
            if (CustomDrawCell != null) CustomDrawCell(this, new PivotCustomDrawCellEventArgs(cell, look));
            look.ApplyTo(e.CellStyle);
        }

        public void BeginInit() { initializing++; }

        public void EndInit()
        {
            if (initializing > 0) initializing--;
            if (dataSource != null) RefreshData();
        }

        public PivotGridOptionsPrint OptionsPrint { get; } = new PivotGridOptionsPrint();
        public PivotGridOptionsChartDataSource OptionsChartDataSource { get; } = new PivotGridOptionsChartDataSource();
        public PivotGridOptionsCustomization OptionsCustomization { get; } = new PivotGridOptionsCustomization();
        public PivotGridOptionsSelection OptionsSelection { get; } = new PivotGridOptionsSelection();

        /// <summary>Previews the shown cross-tab as printed text.</summary>
        public void ShowPrintPreview()
        {
            List<string> headers; List<object[]> rows;
            Shown(out headers, out rows);
            XtraPrinting.TablePrinter.Preview(Text, headers, rows);
        }

        public void ExportToPdf(string filePath) { List<string> h; List<object[]> r; Shown(out h, out r); XtraPrinting.TablePrinter.WritePdf(filePath, h, r); }

    }
}
