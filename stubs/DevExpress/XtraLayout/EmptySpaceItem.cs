// Stand-in for DevExpress DevExpress.XtraLayout.EmptySpaceItem, written from this project's callers.
namespace DevExpress.XtraLayout
{
    /// <summary>A blank cell of a layout.</summary>
    public class EmptySpaceItem : BaseLayoutItem
    {
        public EmptySpaceItem() { TextVisible = false; }
    }
}
