// Stand-in for DevExpress DevExpress.XtraEditors.TableLayout.TableSpan, written from this project's callers.
namespace DevExpress.XtraEditors.TableLayout
{
    public class TableSpan
    {
        public int RowIndex { get; set; }
        public int ColumnIndex { get; set; }
        public int ColumnSpan { get; set; } = 1;
    }
}
