// Stand-in for DevExpress DevExpress.XtraVerticalGrid.Rows.EditorRow, written from this project's callers.
namespace DevExpress.XtraVerticalGrid.Rows
{
    public class EditorRow : BaseRow
    {
        public EditorRow() { }
        public EditorRow(string fieldName) { Properties.FieldName = fieldName; }
    }
}
