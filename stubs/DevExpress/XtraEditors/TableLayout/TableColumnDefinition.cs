// Stand-in for DevExpress DevExpress.XtraEditors.TableLayout.TableColumnDefinition, written from this project's callers.
namespace DevExpress.XtraEditors.TableLayout
{
    public class TableColumnDefinition
    {
        public double Length { get; set; } = 1;
    }
}
