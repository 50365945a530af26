// Stand-in for DevExpress DevExpress.XtraGrid.Views.Tile.TileView, written from this project's callers.
using System.Collections.Generic;
using System.Windows.Forms;
using DevExpress.XtraEditors.TableLayout;

namespace DevExpress.XtraGrid.Views.Tile
{
    /// <summary>A view of rows as tiles; the stand-in shows its columns as a table, and a right click on a row
    /// raises ItemRightClick.</summary>
    public class TileView : DevExpress.XtraGrid.Views.Grid.GridView
    {
        public TileView() { }
        public TileView(GridControl ownerGrid) : base(ownerGrid) { }

        public new TileViewAppearances Appearance { get; } = new TileViewAppearances();
        public TileViewOptionsTiles OptionsTiles { get; } = new TileViewOptionsTiles();
        public TileViewColumnSet ColumnSet { get; } = new TileViewColumnSet();
        public List<TileViewItemElement> TileTemplate { get; } = new List<TileViewItemElement>();
        public List<TableColumnDefinition> TileColumns { get; } = new List<TableColumnDefinition>();
        public List<TableRowDefinition> TileRows { get; } = new List<TableRowDefinition>();
        public List<TableSpan> TileSpans { get; } = new List<TableSpan>();
        public System.Drawing.Color FocusBorderColor { get; set; }

        public event TileViewItemCustomizeEventHandler ItemCustomize;
        public event TileViewItemClickEventHandler ItemClick;
        public event TileViewItemClickEventHandler ItemRightClick;

        internal override void Bind()
        {
            base.Bind();
            var t = Table;
            if (t == null) return;
            t.CellMouseClick -= OnCellMouseClick;
            t.CellMouseClick += OnCellMouseClick;
            if (ItemCustomize != null) for (int i = 0; i < RowCount; i++) ItemCustomize(this, new TileViewItemCustomizeEventArgs(new TileViewItem(i)));
        }

        void OnCellMouseClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            if (e.RowIndex < 0 || GridControl == null || GridControl.MainView != this) return;
            var args = new TileViewItemClickEventArgs(new TileViewItem(e.RowIndex));
            if (e.Button == MouseButtons.Right) ItemRightClick?.Invoke(this, args); else ItemClick?.Invoke(this, args);
        }
    }
}
