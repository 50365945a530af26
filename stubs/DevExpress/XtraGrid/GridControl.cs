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
        public const int InvalidRowHandle = int.MinValue;
        public const int NewItemRowHandle = int.MinValue + 1;

        readonly DataGridView table = new DataGridView();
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
            table.Click += (s, e) => { OnClick(e); if (mainView != null) mainView.RaiseClick(e); };
            table.DoubleClick += (s, e) => { OnDoubleClick(e); if (mainView != null) mainView.RaiseDoubleClick(e); };
            table.KeyDown += (s, e) => { OnKeyDown(e); if (mainView != null) mainView.RaiseKeyDown(e); };
            table.KeyUp += (s, e) => { OnKeyUp(e); if (mainView != null) mainView.RaiseKeyUp(e); };
            table.KeyPress += (s, e) => { OnKeyPress(e); if (mainView != null) mainView.RaiseKeyPress(e); };
            table.MouseDown += (s, e) => { OnMouseDown(e); if (mainView != null) mainView.RaiseMouseDown(e); };
            table.MouseUp += (s, e) => { OnMouseUp(e); if (mainView != null) mainView.RaiseMouseUp(e); };
            Controls.Add(table);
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

        public bool UseEmbeddedNavigator { get; set; }

        void Rebind()
        {
            if (initializing == 0 && mainView != null) mainView.Bind();
        }

        public void RefreshDataSource() { if (mainView != null) mainView.RefreshData(); }

        public void ForceInitialize() { Rebind(); }

        public void BeginUpdate() { initializing++; }

        public void EndUpdate() { EndInit(); }

        public void BeginInit() { initializing++; }

        public void EndInit()
        {
            if (initializing > 0) initializing--;
            Rebind();
        }
    }
}
