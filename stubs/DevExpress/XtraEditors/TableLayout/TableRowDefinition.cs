// Stand-in for DevExpress DevExpress.XtraEditors.TableLayout.TableRowDefinition, written from this project's callers.
namespace DevExpress.XtraEditors.TableLayout
{
    public class TableRowDefinition
    {
        public double Length { get; set; } = 1;
    }
}
