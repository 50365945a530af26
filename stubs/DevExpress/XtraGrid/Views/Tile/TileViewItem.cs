// Stand-in for DevExpress DevExpress.XtraGrid.Views.Tile.TileViewItem, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Tile
{
    public class TileViewItem
    {
        internal TileViewItem(int rowHandle) { RowHandle = rowHandle; }
        public int RowHandle { get; private set; }
        public bool Checked { get; set; }

        readonly System.Collections.Generic.Dictionary<string, TileViewItemElement> elements = new System.Collections.Generic.Dictionary<string, TileViewItemElement>();

        /// <summary>The item's element of that name (made on first use), whose appearance a customize handler sets.</summary>
        public TileViewItemElement this[string name]
        {
            get
            {
                TileViewItemElement element;
                if (!elements.TryGetValue(name ?? string.Empty, out element))
                    elements[name ?? string.Empty] = element = new TileViewItemElement();
                return element;
            }
        }
    }
}
