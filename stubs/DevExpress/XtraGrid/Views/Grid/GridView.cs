// Stand-in for DevExpress DevExpress.XtraGrid.Views.Grid.GridView, written from this project's callers.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraGrid.Views.Base;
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
            optionsView.Changed = optionsBehavior.Changed = optionsSelection.Changed = appearance.Changed = OptionsCustomization.Changed = () => { if (Table != null) ConfigureTable(Table); };
            OptionsFind.Changed = () => { if (GridControl != null && OptionsFind.AlwaysVisible) GridControl.FindPanelVisible = true; };
            SortInfo.Changed = ApplySort;
        }

        public GridView(GridControl ownerGrid) : this() { GridControl = ownerGrid; }

        public GridOptionsView OptionsView { get { return optionsView; } }
        public GridOptionsBehavior OptionsBehavior { get { return optionsBehavior; } }
        public GridOptionsSelection OptionsSelection { get { return optionsSelection; } }
        public GridOptionsPrint OptionsPrint { get { return optionsPrint; } }
        public GridOptionsMenu OptionsMenu { get; } = new GridOptionsMenu();
        public GridViewAppearances Appearance { get { return appearance; } }

        public XtraEditors.Controls.BorderStyles BorderStyle { get; set; }
        public GridGroupSummaryItemCollection GroupSummary { get; } = new GridGroupSummaryItemCollection();

        internal override bool AutoPopulate { get { return optionsBehavior.AutoPopulateColumns; } }

        internal override void ConfigureTable(DataGridView t)
        {
            t.ReadOnly = !optionsBehavior.Editable || optionsBehavior.ReadOnly;
            t.AllowUserToAddRows = false;
            t.AllowUserToDeleteRows = false;
            t.MultiSelect = optionsSelection.MultiSelect;
            t.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            t.AllowUserToResizeColumns = OptionsCustomization.AllowColumnResizing;
            t.AllowUserToOrderColumns = OptionsCustomization.AllowColumnMoving;
            if (!OptionsCustomization.AllowSort) foreach (DataGridViewColumn c in t.Columns) c.SortMode = DataGridViewColumnSortMode.NotSortable;
            if (GridControl != null) GridControl.ShowParts();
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
            if (t.Columns[e.ColumnIndex] is DataGridViewImageColumn)
            {
                var bytes = value as byte[];
                if (bytes != null)
                {
                    try { e.Value = Image.FromStream(new System.IO.MemoryStream(bytes)); } catch (ArgumentException) { e.Value = null; }
                    e.FormattingApplied = true;
                }
            }
            else if (t.Columns[e.ColumnIndex] is DataGridViewCheckBoxColumn)
            {
                if (column.Unbound) { e.Value = value; e.FormattingApplied = true; }
            }
            else
            {
                e.Value = DisplayTextOf(e.RowIndex, column, value);
                e.FormattingApplied = true;
            }
            var look = new AppearanceObject();
            foreach (var rule in FormatRules)
            {
                if (!rule.Enabled || rule.Rule == null) continue;
                var tested = rule.Column ?? column;
                bool here = rule.ApplyToRow || (rule.ColumnApplyTo ?? tested) == column;
                if (here && rule.Rule.Matches(GetRowCellValue(e.RowIndex, tested), GetRow(e.RowIndex))) look.Assign(rule.Rule.Look);
            }
            if (RowStyle != null) RowStyle(this, new RowStyleEventArgs(e.RowIndex, look));
            if (RowCellStyle != null) RowCellStyle(this, new RowCellStyleEventArgs(e.RowIndex, column, value, look));
            if (CustomDrawCell != null)
            {
                var draw = new RowCellCustomDrawEventArgs(e.RowIndex, column, value, e.Value as string, look);
                CustomDrawCell(this, draw);
                if (!(t.Columns[e.ColumnIndex] is DataGridViewCheckBoxColumn) && !(t.Columns[e.ColumnIndex] is DataGridViewImageColumn)) e.Value = draw.DisplayText;
            }
            look.ApplyTo(e.CellStyle);
            if (!look.BackColor.IsEmpty && look.BackColor.A == 255) e.CellStyle.SelectionBackColor = ControlPaint.Dark(look.BackColor, 0.1f);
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

        /// <summary>The rows keep one height here, so the automatic height changes nothing.</summary>
        public void BestFitColumns(bool applyAutoHeight) { BestFitColumns(); }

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
        public event RowCellCustomDrawEventHandler CustomDrawCell;
        public event RowClickEventHandler RowClick;
        public event CustomMasterRowEventHandler MasterRowExpanded;
        public event MasterRowGetRelationNameEventHandler MasterRowGetRelationDisplayCaption;

        internal void RaiseRowClick(MouseEventArgs e, int rowHandle) { RowClick?.Invoke(this, new RowClickEventArgs(e, rowHandle)); }
        public event RowCellStyleEventHandler RowCellStyle;

        public GridOptionsCustomization OptionsCustomization { get; } = new GridOptionsCustomization();
        public Base.ColumnViewOptionsFind OptionsFind { get; } = new Base.ColumnViewOptionsFind();
        public GridOptionsEditForm OptionsEditForm { get; } = new GridOptionsEditForm();
        public GridOptionsNavigation OptionsNavigation { get; } = new GridOptionsNavigation();
        public GridViewPrintAppearances AppearancePrint { get; } = new GridViewPrintAppearances();
        public GridFormatRuleCollection FormatRules { get; } = new GridFormatRuleCollection();
        public DevExpress.XtraGrid.Columns.GridColumnSortInfoCollection SortInfo { get; } = new DevExpress.XtraGrid.Columns.GridColumnSortInfoCollection();

        string viewCaption = "";
        public string ViewCaption { get { return viewCaption; } set { viewCaption = value ?? ""; if (GridControl != null) GridControl.ShowParts(); } }
        public string PreviewFieldName { get; set; }
        public string NewItemRowText { get; set; }
        public Rectangle CustomizationFormBounds { get; set; }

        /// <summary>Rows are not grouped in the stand-in, so there are no groups to expand or count (a
        /// number of grouped columns set by a designer is not applied).</summary>
        public int GroupCount { get { return 0; } set { } }
        public void ExpandAllGroups() { }
        public void CollapseAllGroups() { }

        /// <summary>A detail (master-detail) view is a clone shown under a master row; the stand-in shows none.</summary>
        public bool IsDetailView { get { return false; } }
        public bool IsFindPanelVisible { get { return GridControl != null && GridControl.FindPanelVisible; } }

        public void ShowFindPanel() { if (GridControl != null) GridControl.FindPanelVisible = true; }

        public void HideFindPanel() { if (GridControl != null) GridControl.FindPanelVisible = false; }

        /// <summary>Sorts the shown rows by SortInfo (a DataView sort expression for tables).</summary>
        void ApplySort()
        {
            var parts = new List<string>();
            foreach (var s in SortInfo)
                if (s.Column != null && !string.IsNullOrEmpty(s.Column.FieldName) && s.SortOrder != DevExpress.Data.ColumnSortOrder.None)
                    parts.Add("[" + s.Column.FieldName + "]" + (s.SortOrder == DevExpress.Data.ColumnSortOrder.Descending ? " DESC" : ""));
            try { Source.Sort = parts.Count == 0 ? null : string.Join(", ", parts); }
            catch (Exception ex) when (ex is ArgumentException || ex is NotSupportedException || ex is IndexOutOfRangeException) { }
        }


        /// <summary>The rows now on screen.</summary>
        public ViewInfo.GridViewInfo GetViewInfo()
        {
            var info = new ViewInfo.GridViewInfo();
            var t = Table;
            if (t == null) return info;
            for (int i = 0; i < t.RowCount; i++)
                if (t.Rows[i].Displayed) info.RowsInfo.Add(new ViewInfo.GridRowInfo(i, t.GetRowDisplayRectangle(i, false)));
            return info;
        }


        public GridOptionsFilter OptionsFilter { get; } = new GridOptionsFilter();
        public GridOptionsDetail OptionsDetail { get; } = new GridOptionsDetail();
        public string PaintStyleName { get; set; }
        public string GroupPanelText { get; set; }
        public DrawFocusRectStyle FocusRectStyle { get; set; }
        public Base.ScrollVisibility HorzScrollVisibility { get; set; }
        public Base.ShowButtonModeEnum ShowButtonMode { get; set; }

        Base.ViewFilter activeFilter;
        public Base.ViewFilter ActiveFilter { get { return activeFilter ?? (activeFilter = new Base.ViewFilter(this)); } }

        bool activeFilterEnabled = true;
        string disabledFilter;

        /// <summary>Turns ActiveFilterString off and on again.</summary>
        public bool ActiveFilterEnabled
        {
            get { return activeFilterEnabled; }
            set
            {
                if (activeFilterEnabled == value) return;
                activeFilterEnabled = value;
                if (!value) { disabledFilter = ActiveFilterString; ActiveFilterString = ""; }
                else if (disabledFilter != null) { ActiveFilterString = disabledFilter; disabledFilter = null; }
            }
        }

        public bool IsFilterRow(int rowHandle) { return false; }
        public int GetChildRowHandle(int rowHandle, int childIndex) { return GridControl.InvalidRowHandle; }
        public BaseView GetDetailView(int rowHandle, int relationIndex) { return null; }


        /// <summary>The value in the cell being edited.</summary>
        public object EditingValue
        {
            get { var t = Table; return t != null && t.IsCurrentCellInEditMode ? t.CurrentCell.EditedFormattedValue : null; }
            set { var t = Table; if (t != null && t.CurrentCell != null) t.CurrentCell.Value = value; }
        }

        public void ShowPrintPreview() { if (GridControl != null) GridControl.ShowPrintPreview(); }

        public void ShowLoadingPanel() { if (GridControl != null) GridControl.Cursor = Cursors.WaitCursor; }
        public void HideLoadingPanel() { if (GridControl != null) GridControl.Cursor = Cursors.Default; }

        /// <summary>Copies the selected rows' shown texts as tab-separated lines.</summary>
        public void CopyToClipboard()
        {
            var lines = new List<string>();
            var shown = new List<GridColumn>();
            foreach (var c in Columns) if (c.Visible) shown.Add(c);
            shown.Sort((a, b) => a.VisibleIndex.CompareTo(b.VisibleIndex));
            if (OptionsBehavior.CopyToClipboardWithColumnHeaders) lines.Add(string.Join("\t", shown.ConvertAll(c => c.Caption)));
            foreach (int r in GetSelectedRows()) lines.Add(string.Join("\t", shown.ConvertAll(c => GetRowCellDisplayText(r, c))));
            if (lines.Count > 0) Clipboard.SetText(string.Join(Environment.NewLine, lines));
        }

        /// <summary>Saves the columns' field, caption, place, visibility and width.</summary>
        public void SaveLayoutToXml(string path)
        {
            using (var s = System.IO.File.Create(path)) SaveLayoutToStream(s);
        }

        public void SaveLayoutToXml(string path, DevExpress.Utils.OptionsLayoutBase options) { SaveLayoutToXml(path); }

        public void RestoreLayoutFromXml(string path, DevExpress.Utils.OptionsLayoutBase options) { RestoreLayoutFromXml(path); }

        public void RestoreLayoutFromXml(string path)
        {
            using (var s = System.IO.File.OpenRead(path)) RestoreLayoutFromStream(s);
        }

        public void RestoreLayoutFromStream(System.IO.Stream stream)
        {
            var doc = System.Xml.Linq.XElement.Load(stream);
            BeginUpdate();
            foreach (var e in doc.Elements("Column"))
            {
                var c = Columns.ColumnByName((string)e.Attribute("Name")) ?? Columns.ColumnByFieldName((string)e.Attribute("FieldName"));
                if (c == null) continue;
                c.VisibleIndex = (int)e.Attribute("VisibleIndex");
                c.Width = (int)e.Attribute("Width");
            }
            EndUpdate();
        }


        /// <summary>The row, cell or header at a point of the grid control.</summary>
        public ViewInfo.GridHitInfo CalcHitInfo(Point point)
        {
            var t = Table;
            if (t == null) return new ViewInfo.GridHitInfo(GridControl.InvalidRowHandle, null, false, false);
            var hit = t.HitTest(point.X, point.Y);
            GridColumn column = hit.ColumnIndex >= 0 ? t.Columns[hit.ColumnIndex].Tag as GridColumn : null;
            bool inRow = hit.Type == DataGridViewHitTestType.Cell || hit.Type == DataGridViewHitTestType.RowHeader;
            return new ViewInfo.GridHitInfo(inRow ? hit.RowIndex : GridControl.InvalidRowHandle, column, inRow, hit.Type == DataGridViewHitTestType.ColumnHeader);
        }


        public int DetailHeight { get; set; }
        public int BestFitMaxRowCount { get; set; } = -1;

        /// <summary>The handle of the row shown at a place (no groups, so the place itself).</summary>
        public int GetVisibleRowHandle(int rowVisibleIndex) { return IsValidRowHandle(rowVisibleIndex) ? rowVisibleIndex : GridControl.InvalidRowHandle; }

        public int GetChildRowCount(int rowHandle) { return 0; }

        public void BeginSort() { BeginUpdate(); }
        public void EndSort() { EndUpdate(); }

        public void ClearGrouping() { foreach (var c in Columns) c.GroupIndex = -1; }

        public void SaveLayoutToStream(System.IO.Stream stream)
        {
            var doc = new System.Xml.Linq.XElement("GridLayout");
            foreach (var c in Columns)
                doc.Add(new System.Xml.Linq.XElement("Column", new System.Xml.Linq.XAttribute("Name", c.Name ?? ""), new System.Xml.Linq.XAttribute("FieldName", c.FieldName),
                    new System.Xml.Linq.XAttribute("VisibleIndex", c.VisibleIndex), new System.Xml.Linq.XAttribute("Width", c.Width)));
            doc.Save(stream);
        }

    }
}
