// Stand-in for DevExpress DevExpress.XtraVerticalGrid.Rows.CategoryRow, written from this project's callers.
namespace DevExpress.XtraVerticalGrid.Rows
{
    public class CategoryRow : BaseRow
    {
        public CategoryRow() { }
        public CategoryRow(string caption) { Properties.Caption = caption; }
    }
}
