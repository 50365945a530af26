// Stand-in for DevExpress DevExpress.XtraGrid.Views.Base.ColumnView, written from this project's callers.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid.Columns;

namespace DevExpress.XtraGrid.Views.Base
{
    /// <summary>A view of rows and columns. A row handle is the row's place in the shown (sorted, filtered) list.</summary>
    public class ColumnView : BaseView
    {
        readonly GridColumnCollection columns;
        readonly BindingSource source = new BindingSource();
        int lastFocused = GridControl.InvalidRowHandle;
        bool binding;
        string activeFilterString = "";

        public ColumnView()
        {
            columns = new GridColumnCollection(this);
        }

        public GridColumnCollection Columns { get { return columns; } }

        public override object DataSource { get { return source.List; } }

        /// <summary>The shown rows, in display order.</summary>
        internal BindingSource Source { get { return source; } }

        internal void ColumnsChanged()
        {
            if (!Updating && !binding && Table != null) BuildColumns();
        }

        internal override void Bind()
        {
            var grid = GridControl;
            var table = Table;
            if (grid == null || table == null || Updating) return;
            binding = true;
            try
            {
                object ds = grid.DataSource;
                if (!ReferenceEquals(source.DataSource, ds) || source.DataMember != (grid.DataMember ?? ""))
                {
                    source.DataSource = null;
                    source.DataMember = "";
                    if (ds != null)
                    {
                        source.DataSource = ds;
                        if (!string.IsNullOrEmpty(grid.DataMember)) source.DataMember = grid.DataMember;
                    }
                    ApplyFilter();
                }
                else source.ResetBindings(false);
                if (table.DataSource != source) table.DataSource = source;
                if (columns.Count == 0 && ds != null && AutoPopulate) PopulateColumnsCore();
            }
            finally { binding = false; }
            BuildColumns();
            grid.ShowParts();
        }

        /// <summary>Whether a grid with no columns makes them from the data's fields.</summary>
        internal virtual bool AutoPopulate { get { return true; } }

        internal void BuildColumns()
        {
            var table = Table;
            if (table == null) return;
            table.SuspendLayout();
            try
            {
                table.AutoGenerateColumns = false;
                var shown = new List<GridColumn>();
                foreach (var c in columns) if (c.Visible) shown.Add(c);
                shown.Sort((a, b) => a.VisibleIndex.CompareTo(b.VisibleIndex));
                table.Columns.Clear();
                foreach (var c in shown) table.Columns.Add(MakeColumn(c));
                ConfigureTable(table);
            }
            finally { table.ResumeLayout(); }
            Layout?.Invoke(this, EventArgs.Empty);
        }

        DataGridViewColumn MakeColumn(GridColumn c)
        {
            DataGridViewColumn col;
            var check = c.ColumnEdit as RepositoryItemCheckEdit;
            if (check != null)
                col = new DataGridViewCheckBoxColumn { TrueValue = check.ValueChecked, FalseValue = check.ValueUnchecked };
            else if (c.ColumnEdit is RepositoryItemPictureEdit)
                col = new DataGridViewImageColumn { ImageLayout = DataGridViewImageCellLayout.Zoom };
            else if (IsBoolean(c.FieldName) && c.ColumnEdit == null)
                col = new DataGridViewCheckBoxColumn();
            else
                col = new DataGridViewTextBoxColumn();
            col.DataPropertyName = c.Unbound ? "" : c.FieldName;
            col.HeaderText = c.Caption;
            col.ToolTipText = c.ToolTip;
            col.Name = string.IsNullOrEmpty(c.Name) ? c.FieldName : c.Name;
            col.Width = Math.Max(5, c.Width);
            col.FillWeight = Math.Max(1, c.Width);
            col.Tag = c;
            col.ReadOnly = !c.OptionsColumn.AllowEdit || c.OptionsColumn.ReadOnly;
            col.SortMode = c.OptionsColumn.AllowSort != Utils.DefaultBoolean.False ? DataGridViewColumnSortMode.Automatic : DataGridViewColumnSortMode.NotSortable;
            c.AppearanceCell.ApplyTo(col.DefaultCellStyle);
            if (c.AppearanceCell.Options.UseTextOptions || c.AppearanceCell.TextOptions.HAlignment != Utils.HorzAlignment.Default)
                col.DefaultCellStyle.Alignment = ToCellAlignment(c.AppearanceCell.TextOptions.HAlignment);
            return col;
        }

        static DataGridViewContentAlignment ToCellAlignment(Utils.HorzAlignment h)
        {
            return h == Utils.HorzAlignment.Center ? DataGridViewContentAlignment.MiddleCenter : h == Utils.HorzAlignment.Far ? DataGridViewContentAlignment.MiddleRight : DataGridViewContentAlignment.MiddleLeft;
        }

        bool IsBoolean(string field)
        {
            var p = ListSource.FieldsOf(source.List).Find(field, true);
            return p != null && (p.PropertyType == typeof(bool) || p.PropertyType == typeof(bool?));
        }

        /// <summary>Sets the DataGridView's behaviour from the view's options.</summary>
        internal virtual void ConfigureTable(DataGridView table) { }

        void PopulateColumnsCore()
        {
            int i = 0;
            foreach (PropertyDescriptor p in ListSource.FieldsOf(source.List))
            {
                if (typeof(IList).IsAssignableFrom(p.PropertyType) && p.PropertyType != typeof(byte[])) continue;
                var c = new GridColumn { FieldName = p.Name, Name = "col" + p.Name };
                columns.Add(c);
                c.VisibleIndex = i++;
            }
        }

        // ----- rows -----

        public int RowCount { get { return source.Count; } }

        public int DataRowCount { get { return source.Count; } }

        public bool IsValidRowHandle(int rowHandle) { return rowHandle >= 0 && rowHandle < source.Count; }

        public bool IsDataRow(int rowHandle) { return IsValidRowHandle(rowHandle); }

        public bool IsGroupRow(int rowHandle) { return false; }

        public bool IsNewItemRow(int rowHandle) { return rowHandle == GridControl.NewItemRowHandle; }

        int Resolve(int rowHandle) { return rowHandle == GridControl.NewItemRowHandle ? source.Position : rowHandle; }

        /// <summary>The data object (a DataRowView for tables) of a row.</summary>
        public object GetRow(int rowHandle)
        {
            rowHandle = Resolve(rowHandle);
            return IsValidRowHandle(rowHandle) ? source[rowHandle] : null;
        }

        public DataRow GetDataRow(int rowHandle) { return ListSource.DataRow(GetRow(rowHandle)); }

        public object GetFocusedRow() { return GetRow(FocusedRowHandle); }

        public DataRow GetFocusedDataRow() { return GetDataRow(FocusedRowHandle); }

        static string FieldOf(object column)
        {
            var c = column as GridColumn;
            return c != null ? c.FieldName : Convert.ToString(column);
        }

        readonly Dictionary<object, Dictionary<GridColumn, object>> unboundValues = new Dictionary<object, Dictionary<GridColumn, object>>();

        public object GetRowCellValue(int rowHandle, GridColumn column)
        {
            if (column == null || !column.Unbound) return GetRowCellValue(rowHandle, column == null ? null : column.FieldName);
            object row = GetRow(rowHandle);
            if (row == null) return null;
            Dictionary<GridColumn, object> kept;
            object value = null;
            if (unboundValues.TryGetValue(row, out kept)) kept.TryGetValue(column, out value);
            if (CustomUnboundColumnData != null)
            {
                var e = new CustomColumnDataEventArgs(column, GetDataSourceRowIndex(rowHandle), row, value, true);
                CustomUnboundColumnData(this, e);
                value = e.Value;
            }
            return value;
        }

        void SetUnbound(int rowHandle, GridColumn column, object value)
        {
            object row = GetRow(rowHandle);
            if (row == null) return;
            Dictionary<GridColumn, object> kept;
            if (!unboundValues.TryGetValue(row, out kept)) unboundValues[row] = kept = new Dictionary<GridColumn, object>();
            kept[column] = value;
            CustomUnboundColumnData?.Invoke(this, new CustomColumnDataEventArgs(column, GetDataSourceRowIndex(rowHandle), row, value, false));
        }

        public object GetRowCellValue(int rowHandle, string fieldName)
        {
            var c = columns.ColumnByFieldName(fieldName);
            if (c != null && c.Unbound) return GetRowCellValue(rowHandle, c);
            object row = GetRow(rowHandle);
            return row == null ? null : ListSource.Field(row, fieldName);
        }

        public string GetRowCellDisplayText(int rowHandle, GridColumn column)
        {
            object v = GetRowCellValue(rowHandle, column);
            return column == null ? Convert.ToString(v) : DisplayTextOf(rowHandle, column, v);
        }

        public string GetRowCellDisplayText(int rowHandle, string fieldName)
        {
            var c = columns.ColumnByFieldName(fieldName);
            return c == null ? Convert.ToString(GetRowCellValue(rowHandle, fieldName)) : GetRowCellDisplayText(rowHandle, c);

        }

        internal string DisplayTextOf(int rowHandle, GridColumn column, object value)
        {
            string text;
            var look = column.ColumnEdit as RepositoryItemLookUpEditBase;
            var images = column.ColumnEdit as RepositoryItemImageComboBox;
            if (images != null)
            {
                var item = images.Items.GetItem(value);
                text = item == null ? "" : item.Description;
            }
            else if (look != null)
            {
                object row = look.GetDataSourceRowByKeyValue(value);
                text = row == null ? "" : look.DisplayOf(row);
            }
            else if (column.ColumnEdit != null && string.IsNullOrEmpty(column.DisplayFormat.FormatString) && !string.IsNullOrEmpty(column.ColumnEdit.DisplayFormat.FormatString))
                text = column.ColumnEdit.DisplayFormat.GetDisplayText(value);
            else text = column.DisplayFormat.GetDisplayText(value);
            var e = new CustomColumnDisplayTextEventArgs(GetDataSourceRowIndex(rowHandle), column, value, text);
            CustomColumnDisplayText?.Invoke(this, e);
            return e.DisplayText;
        }

        public object GetFocusedRowCellValue(GridColumn column) { return GetRowCellValue(FocusedRowHandle, column); }

        public object GetFocusedRowCellValue(string fieldName) { return GetRowCellValue(FocusedRowHandle, fieldName); }

        public string GetFocusedRowCellDisplayText(GridColumn column) { return GetRowCellDisplayText(FocusedRowHandle, column); }

        public string GetFocusedRowCellDisplayText(string fieldName) { return GetRowCellDisplayText(FocusedRowHandle, fieldName); }

        public void SetRowCellValue(int rowHandle, GridColumn column, object value)
        {
            if (column != null && column.Unbound)
            {
                SetUnbound(Resolve(rowHandle), column, value);
                int h = Resolve(rowHandle);
                if (Table != null && h >= 0 && h < Table.RowCount) Table.InvalidateRow(h);
                CellValueChanged?.Invoke(this, new CellValueChangedEventArgs(h, column, value));
                return;
            }
            SetRowCellValue(rowHandle, column == null ? null : column.FieldName, value);
        }

        public void SetRowCellValue(int rowHandle, string fieldName, object value)
        {
            object row = GetRow(rowHandle);
            if (row == null || string.IsNullOrEmpty(fieldName)) return;
            var drv = row as DataRowView;
            if (drv != null) drv[fieldName] = value ?? DBNull.Value;
            else
            {
                var p = TypeDescriptor.GetProperties(row).Find(fieldName, true);
                if (p == null) return;
                p.SetValue(row, value);
            }
            int h = Resolve(rowHandle);
            if (Table != null && h < Table.RowCount) Table.InvalidateRow(h);
            CellValueChanged?.Invoke(this, new CellValueChangedEventArgs(h, columns.ColumnByFieldName(fieldName), value));
        }

        /// <summary>The index of the row in the data source's own list.</summary>
        internal int GetDataSourceRowIndex(int rowHandle)
        {
            object row = GetRow(rowHandle);
            if (row == null) return -1;
            var dr = ListSource.DataRow(row);
            if (dr != null) return dr.Table.Rows.IndexOf(dr);
            var list = ListSource.Rows(GridControl == null ? null : GridControl.DataSource, GridControl == null ? null : GridControl.DataMember);
            return list.IndexOf(row);
        }

        public int GetRowHandle(int dataSourceIndex)
        {
            var list = ListSource.Rows(GridControl == null ? null : GridControl.DataSource, GridControl == null ? null : GridControl.DataMember);
            if (dataSourceIndex < 0 || dataSourceIndex >= list.Count) return GridControl.InvalidRowHandle;
            object target = list[dataSourceIndex];
            var dr = ListSource.DataRow(target);
            for (int i = 0; i < source.Count; i++)
            {
                if (ReferenceEquals(source[i], target)) return i;
                if (dr != null && ReferenceEquals(ListSource.DataRow(source[i]), dr)) return i;
            }
            return GridControl.InvalidRowHandle;
        }

        // ----- focus and selection -----

        public int FocusedRowHandle
        {
            get
            {
                var t = Table;
                if (t != null && t.CurrentCell != null) return t.CurrentCell.RowIndex < source.Count ? t.CurrentCell.RowIndex : GridControl.NewItemRowHandle;
                return source.Count > 0 ? Math.Min(Math.Max(0, source.Position), source.Count - 1) : GridControl.InvalidRowHandle;
            }
            set
            {
                if (!IsValidRowHandle(value)) return;
                source.Position = value;
                var t = Table;
                if (t == null || value >= t.RowCount) { OnFocusChanged(); return; }
                int col = t.CurrentCell != null ? t.CurrentCell.ColumnIndex : FirstVisibleColumn(t);
                if (col >= 0)
                {
                    try { t.CurrentCell = t.Rows[value].Cells[col]; } catch (InvalidOperationException) { }
                }
                if (!t.MultiSelect || t.SelectedRows.Count <= 1)
                {
                    t.ClearSelection();
                    t.Rows[value].Selected = true;
                }
                OnFocusChanged();
            }
        }

        static int FirstVisibleColumn(DataGridView t)
        {
            foreach (DataGridViewColumn c in t.Columns) if (c.Visible) return c.Index;
            return -1;
        }

        public GridColumn FocusedColumn
        {
            get
            {
                var t = Table;
                return t != null && t.CurrentCell != null ? t.Columns[t.CurrentCell.ColumnIndex].Tag as GridColumn : null;
            }
            set
            {
                var t = Table;
                if (t == null || value == null || t.CurrentCell == null) return;
                foreach (DataGridViewColumn c in t.Columns)
                    if (c.Tag == value) t.CurrentCell = t.Rows[t.CurrentCell.RowIndex].Cells[c.Index];
            }
        }

        /// <summary>Raises FocusedRowChanged when the focused row is another than last time.</summary>
        internal void OnFocusChanged()
        {
            int now = FocusedRowHandle;
            if (now == lastFocused) return;
            int prev = lastFocused;
            lastFocused = now;
            FocusedRowChanged?.Invoke(this, new FocusedRowChangedEventArgs(prev, now));
            FocusedRowObjectChanged?.Invoke(this, new FocusedRowObjectChangedEventArgs(now, GetRow(now)));
        }

        public int[] GetSelectedRows()
        {
            var t = Table;
            var list = new List<int>();
            if (t != null)
            {
                foreach (DataGridViewRow r in t.SelectedRows) if (r.Index < source.Count) list.Add(r.Index);
                if (list.Count == 0) foreach (DataGridViewCell c in t.SelectedCells) if (c.RowIndex < source.Count && !list.Contains(c.RowIndex)) list.Add(c.RowIndex);
            }
            if (list.Count == 0 && IsValidRowHandle(FocusedRowHandle)) list.Add(FocusedRowHandle);
            list.Sort();
            return list.ToArray();
        }

        public int SelectedRowsCount { get { return GetSelectedRows().Length; } }

        public bool IsRowSelected(int rowHandle) { return Array.IndexOf(GetSelectedRows(), rowHandle) >= 0; }

        public void SelectRow(int rowHandle)
        {
            var t = Table;
            if (t != null && rowHandle >= 0 && rowHandle < t.RowCount) t.Rows[rowHandle].Selected = true;
        }

        public void UnselectRow(int rowHandle)
        {
            var t = Table;
            if (t != null && rowHandle >= 0 && rowHandle < t.RowCount) t.Rows[rowHandle].Selected = false;
        }

        public void SelectRows(int startRowHandle, int endRowHandle)
        {
            for (int i = Math.Min(startRowHandle, endRowHandle); i <= Math.Max(startRowHandle, endRowHandle); i++) SelectRow(i);
        }

        public void ClearSelection() { if (Table != null) Table.ClearSelection(); }

        public void SelectAll() { if (Table != null) Table.SelectAll(); }

        public void MoveFirst() { FocusedRowHandle = 0; }
        public void MoveNext() { if (FocusedRowHandle + 1 < source.Count) FocusedRowHandle = FocusedRowHandle + 1; }

        // ----- editing -----

        public void AddNewRow()
        {
            source.AddNew();
            int h = source.Position;
            if (Table != null && h < Table.RowCount) FocusedRowHandle = h;
            InitNewRow?.Invoke(this, new Grid.InitNewRowEventArgs(h));
        }

        public void DeleteRow(int rowHandle)
        {
            rowHandle = Resolve(rowHandle);
            if (IsValidRowHandle(rowHandle)) source.RemoveAt(rowHandle);
        }

        public bool PostEditor()
        {
            var t = Table;
            return t == null || t.EndEdit();
        }

        public bool UpdateCurrentRow()
        {
            PostEditor();
            source.EndEdit();
            return true;
        }

        public void ShowEditor() { if (Table != null) Table.BeginEdit(true); }

        public override void RefreshData()
        {
            source.ResetBindings(false);
            if (Table != null) Table.Invalidate();
            if (GridControl != null) GridControl.ShowParts();
        }

        // ----- filter -----

        /// <summary>A filter in the data's own expression syntax (DataView.RowFilter for tables).</summary>
        internal string ActiveFilterString
        {
            get { return activeFilterString; }
            set { activeFilterString = value ?? ""; ApplyFilter(); }
        }

        void ApplyFilter()
        {
            try { source.Filter = string.IsNullOrEmpty(activeFilterString) ? null : activeFilterString; }
            catch (Exception ex) when (ex is EvaluateException || ex is SyntaxErrorException || ex is NotSupportedException) { source.Filter = null; }
            ColumnFilterChanged?.Invoke(this, EventArgs.Empty);
        }

        /// <summary>Hides the rows that CustomRowFilter handlers reject.</summary>
        internal void ApplyRowFilter()
        {
            var t = Table;
            if (t == null || CustomRowFilter == null) return;
            var cm = t.BindingContext[t.DataSource] as CurrencyManager;
            if (cm != null) cm.SuspendBinding();
            for (int i = 0; i < t.RowCount && i < source.Count; i++)
            {
                var e = new RowFilterEventArgs(GetDataSourceRowIndex(i), true);
                CustomRowFilter(this, e);
                if (e.Handled && t.Rows[i].Visible != e.Visible) t.Rows[i].Visible = e.Visible;
            }
            if (cm != null) cm.ResumeBinding();
        }

        public event Data.SelectionChangedEventHandler SelectionChanged;

        List<int> lastSelection = new List<int>();

        /// <summary>Raises SelectionChanged once for each row that entered or left the selection.</summary>
        internal void OnSelectionChanged()
        {
            var now = new List<int>(GetSelectedRows());
            var before = lastSelection;
            lastSelection = now;
            if (SelectionChanged == null) return;
            foreach (int r in now)
                if (!before.Contains(r)) SelectionChanged(this, new Data.SelectionChangedEventArgs(System.ComponentModel.CollectionChangeAction.Add, r));
            foreach (int r in before)
                if (!now.Contains(r)) SelectionChanged(this, new Data.SelectionChangedEventArgs(System.ComponentModel.CollectionChangeAction.Remove, r));
        }

        public event FocusedRowChangedEventHandler FocusedRowChanged;
        public event EventHandler Layout;
        public event FocusedRowObjectChangedEventHandler FocusedRowObjectChanged;
        public event RowFilterEventHandler CustomRowFilter;
        public event PrintInitializeEventHandler PrintInitialize;
        public event BeforePrintRowEventHandler BeforePrintRow;
        public event DevExpress.XtraEditors.Controls.BaseContainerValidateEditorEventHandler ValidatingEditor;
        public event DevExpress.Data.CustomSummaryEventHandler CustomSummaryCalculate;

        /// <summary>Lets CustomSummaryCalculate handlers compute a Custom total over the shown rows.</summary>
        internal object CustomSummary(GridSummaryItem item)
        {
            if (CustomSummaryCalculate == null) return null;
            var e = new DevExpress.Data.CustomSummaryEventArgs { Item = item, SummaryProcess = DevExpress.Data.CustomSummaryProcess.Start };
            CustomSummaryCalculate(this, e);
            e.SummaryProcess = DevExpress.Data.CustomSummaryProcess.Calculate;
            for (int r = 0; r < RowCount; r++)
            {
                e.RowHandle = r;
                e.Row = GetRow(r);
                e.FieldValue = GetRowCellValue(r, item.FieldName);
                CustomSummaryCalculate(this, e);
            }
            e.SummaryProcess = DevExpress.Data.CustomSummaryProcess.Finalize;
            CustomSummaryCalculate(this, e);
            return e.TotalValue;
        }

        internal void RaiseValidatingEditor(DevExpress.XtraEditors.Controls.BaseContainerValidateEditorEventArgs e) { ValidatingEditor?.Invoke(this, e); }
        internal event CellValueChangedEventHandler CellValueChanged;
        public event CustomColumnDisplayTextEventHandler CustomColumnDisplayText;
        public event CustomColumnDataEventHandler CustomUnboundColumnData;
        internal event EventHandler ColumnFilterChanged;
        internal event Grid.InitNewRowEventHandler InitNewRow;

        internal void RaiseCellValueChanged(CellValueChangedEventArgs e) { CellValueChanged?.Invoke(this, e); }
        internal bool HasCustomDisplayText { get { return CustomColumnDisplayText != null; } }
    }
}
