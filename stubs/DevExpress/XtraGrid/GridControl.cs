// Stand-in for DevExpress DevExpress.XtraGrid.GridControl, written from this project's callers.
using System;
using System.ComponentModel;
using System.Windows.Forms;
using DevExpress.XtraGrid.Views.Base;
using DevExpress.XtraGrid.Views.Grid;

namespace DevExpress.XtraGrid
{
    /// <summary>A data grid: shows DataSource through its MainView, using a hosted WinForms DataGridView.</summary>
    public class GridControl : Control, ISupportInitialize
    {
        internal const int InvalidRowHandle = int.MinValue;
        internal const int NewItemRowHandle = int.MinValue + 1;

        readonly DataGridView table = new DataGridView();
        readonly Label caption = new Label { Dock = DockStyle.Top, Height = 22, TextAlign = System.Drawing.ContentAlignment.MiddleCenter, Visible = false };
        readonly TextBox findBox = new TextBox { Dock = DockStyle.Top, Visible = false };
        readonly Label footer = new Label { Dock = DockStyle.Bottom, Height = 20, TextAlign = System.Drawing.ContentAlignment.MiddleRight, Visible = false, BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle };
        BaseView mainView;
        object dataSource;
        string dataMember = "";
        int initializing;

        public GridControl()
        {
            table.Dock = DockStyle.Fill;
            table.BindingContext = new BindingContext();
            table.AllowUserToAddRows = false;
            table.AllowUserToDeleteRows = false;
            table.AutoGenerateColumns = false;
            table.BackgroundColor = System.Drawing.SystemColors.Window;
            table.BorderStyle = System.Windows.Forms.BorderStyle.None;
            table.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            table.CurrentCellChanged += (s, e) => { var v = mainView as ColumnView; if (v != null) v.OnFocusChanged(); };
            table.SelectionChanged += (s, e) => { var v = mainView as ColumnView; if (v != null) v.OnSelectionChanged(); };
            table.CellFormatting += (s, e) => { var v = mainView as GridView; if (v != null) v.FormatCell(e); };
            table.CellValueChanged += (s, e) =>
            {
                var v = mainView as ColumnView;
                if (v == null || e.RowIndex < 0 || e.ColumnIndex < 0) return;
                var col = table.Columns[e.ColumnIndex].Tag as Columns.GridColumn;
                v.RaiseCellValueChanged(new CellValueChangedEventArgs(e.RowIndex, col, v.GetRowCellValue(e.RowIndex, col)));
            };
            table.CurrentCellDirtyStateChanged += (s, e) =>
            {
                if (table.IsCurrentCellDirty && table.CurrentCell is DataGridViewCheckBoxCell) table.CommitEdit(DataGridViewDataErrorContexts.Commit);
            };
            table.DataError += (s, e) => { e.ThrowException = false; };
            table.CellClick += (s, e) =>
            {
                if (e.RowIndex < 0 || e.ColumnIndex < 0) return;
                var col = table.Columns[e.ColumnIndex].Tag as Columns.GridColumn;
                if (col != null && col.ColumnEdit != null) col.ColumnEdit.RaiseClick(mainView);
            };
            table.Click += (s, e) => { OnClick(e); if (mainView != null) mainView.RaiseClick(e); };
            table.DoubleClick += (s, e) => { OnDoubleClick(e); if (mainView != null) mainView.RaiseDoubleClick(e); };
            table.KeyDown += (s, e) => { ProcessGridKey?.Invoke(this, e); if (e.Handled) return; OnKeyDown(e); if (mainView != null) mainView.RaiseKeyDown(e); };
            table.KeyUp += (s, e) => { OnKeyUp(e); if (mainView != null) mainView.RaiseKeyUp(e); };
            table.KeyPress += (s, e) => { OnKeyPress(e); if (mainView != null) mainView.RaiseKeyPress(e); };
            table.MouseDown += (s, e) => { var dx = DevExpress.Utils.DXMouseEventArgs.GetMouseArgs(e); OnMouseDown(dx); if (mainView != null) mainView.RaiseMouseDown(dx); };
            table.MouseUp += (s, e) => { OnMouseUp(e); if (mainView != null) mainView.RaiseMouseUp(e); };
            Controls.Add(table);
            Controls.Add(findBox);
            Controls.Add(caption);
            Controls.Add(footer);
            findBox.TextChanged += (s, e) => Find(findBox.Text);
            table.DataBindingComplete += (s, e) => { ShowParts(); var v = mainView as ColumnView; if (v != null) v.ApplyRowFilter(); };
            table.CellMouseClick += (s, e) => { var v = mainView as GridView; if (v != null && e.RowIndex >= 0) v.RaiseRowClick(e, e.RowIndex); };
            table.CellValidating += (s, e) =>
            {
                var v = mainView as ColumnView;
                if (v == null || !table.IsCurrentCellInEditMode) return;
                var args = new DevExpress.XtraEditors.Controls.BaseContainerValidateEditorEventArgs(e.FormattedValue);
                v.RaiseValidatingEditor(args);
                if (!args.Valid) { e.Cancel = true; table.Rows[e.RowIndex].ErrorText = args.ErrorText; }
                else table.Rows[e.RowIndex].ErrorText = "";
            };
            Size = new System.Drawing.Size(400, 200);
        }

        /// <summary>The WinForms grid that shows the rows.</summary>
        internal DataGridView Table { get { return table; } }

        public object DataSource
        {
            get { return dataSource; }
            set { dataSource = value; Rebind(); }
        }

        public string DataMember
        {
            get { return dataMember; }
            set { dataMember = value ?? ""; Rebind(); }
        }

        public BaseView MainView
        {
            get
            {
                if (mainView == null) MainView = new GridView();
                return mainView;
            }
            set
            {
                mainView = value;
                if (value != null)
                {
                    value.GridControl = this;
                    if (!ViewCollection.Contains(value)) ViewCollection.Add(value);
                }
                Rebind();
            }
        }

        /// <summary>The main view, as a GridView where it is one.</summary>
        public BaseView DefaultView { get { return MainView; } }

        public ViewCollection ViewCollection { get; } = new ViewCollection();

        public XtraEditors.Repository.RepositoryItemCollection RepositoryItems { get; } = new XtraEditors.Repository.RepositoryItemCollection();
        public object MenuManager { get; set; }
        public GridLevelNode LevelTree { get; } = new GridLevelNode();

        /// <summary>Shows the main view's caption and footer totals as its options say.</summary>
        internal void ShowParts()
        {
            var view = mainView as GridView;
            caption.Visible = view != null && view.OptionsView.ShowViewCaption;
            if (view != null) caption.Text = view.ViewCaption;
            var totals = new System.Collections.Generic.List<string>();
            if (view != null && view.OptionsView.ShowFooter)
                foreach (var c in view.Columns)
                    foreach (var item in c.Summary)
                    {
                        if (item.SummaryType == DevExpress.Data.SummaryItemType.None) continue;
                        string field = string.IsNullOrEmpty(item.FieldName) ? c.FieldName : item.FieldName;
                        var values = new System.Collections.Generic.List<object>();
                        for (int r = 0; r < view.RowCount; r++) values.Add(view.GetRowCellValue(r, field));
                        item.SummaryValue = item.SummaryType == DevExpress.Data.SummaryItemType.Custom ? view.CustomSummary(item) : item.Compute(values);
                        totals.Add(c.Caption + ": " + item.GetDisplayText(item.SummaryValue));
                    }
            footer.Text = string.Join("    ", totals);
            footer.Visible = totals.Count > 0;
        }

        internal bool FindPanelVisible
        {
            get { return findBox.Visible; }
            set
            {
                findBox.Visible = value;
                if (!value && findBox.Text.Length > 0) findBox.Text = "";
            }
        }

        /// <summary>Keeps the rows with a shown column containing the text.</summary>
        void Find(string text)
        {
            var view = mainView as GridView;
            if (view == null) return;
            var parts = new System.Collections.Generic.List<string>();
            string quoted = (text ?? "").Replace("'", "''").Replace("[", "[[]").Replace("%", "[%]").Replace("*", "[*]");
            if (quoted.Length > 0)
                foreach (var c in view.Columns)
                    if (c.Visible && !c.Unbound && !string.IsNullOrEmpty(c.FieldName))
                        parts.Add("Convert([" + c.FieldName + "], 'System.String') LIKE '%" + quoted + "%'");
            view.ActiveFilterString = string.Join(" OR ", parts);
        }

        void Contents(out System.Collections.Generic.List<string> headers, out System.Collections.Generic.List<object[]> rows)
        {
            var view = mainView as GridView;
            headers = new System.Collections.Generic.List<string>();
            rows = new System.Collections.Generic.List<object[]>();
            if (view != null) view.GetTable(out headers, out rows);
        }

        public void ShowPrintPreview()
        {
            System.Collections.Generic.List<string> headers; System.Collections.Generic.List<object[]> rows;
            Contents(out headers, out rows);
            XtraPrinting.TablePrinter.Preview(Text, headers, rows);
        }

        public void Print()
        {
            System.Collections.Generic.List<string> headers; System.Collections.Generic.List<object[]> rows;
            Contents(out headers, out rows);
            XtraPrinting.TablePrinter.Print(Text, headers, rows);
        }

        public void ExportToXlsx(string filePath) { Export.TableWriter.Write((GridView)MainView, filePath, "xlsx"); }
        public void ExportToXlsx(string filePath, XtraPrinting.XlsxExportOptions options) { ExportToXlsx(filePath); }
        public void ExportToXls(string filePath) { Export.TableWriter.Write((GridView)MainView, filePath, "xls"); }
        public void ExportToXls(string filePath, XtraPrinting.XlsExportOptions options) { ExportToXls(filePath); }

        public void ExportToPdf(string filePath)
        {
            System.Collections.Generic.List<string> headers; System.Collections.Generic.List<object[]> rows;
            Contents(out headers, out rows);
            XtraPrinting.TablePrinter.WritePdf(filePath, headers, rows);
        }

        void Rebind()
        {
            if (initializing == 0 && mainView != null) mainView.Bind();
        }

        public void RefreshDataSource() { if (mainView != null) mainView.RefreshData(); }

        public void BeginUpdate() { initializing++; }

        public void EndUpdate() { EndInit(); }

        public void BeginInit() { initializing++; }

        public void EndInit()
        {
            if (initializing > 0) initializing--;
            Rebind();
        }

        public ControlNavigator EmbeddedNavigator { get; } = new ControlNavigator();

        public void ShowRibbonPrintPreview() { ShowPrintPreview(); }

        /// <summary>Raised for keys pressed in the grid before it handles them.</summary>
        public event KeyEventHandler ProcessGridKey;

    }
}
