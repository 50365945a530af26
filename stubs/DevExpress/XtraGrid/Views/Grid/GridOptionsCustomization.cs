// Stand-in for DevExpress DevExpress.XtraGrid.Views.Grid.GridOptionsCustomization, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Grid
{
    public class GridOptionsCustomization
    {
        internal System.Action Changed;
        bool allowSort = true, allowColumnResizing = true, allowColumnMoving = true;

        public bool AllowSort { get { return allowSort; } set { allowSort = value; Changed?.Invoke(); } }
        public bool AllowColumnResizing { get { return allowColumnResizing; } set { allowColumnResizing = value; Changed?.Invoke(); } }
        internal bool AllowColumnMoving { get { return allowColumnMoving; } set { allowColumnMoving = value; Changed?.Invoke(); } }
        public bool AllowFilter { get; set; } = true;
        public bool AllowGroup { get; set; } = true;
    }
}
