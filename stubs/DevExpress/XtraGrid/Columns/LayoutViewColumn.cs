// Stand-in for DevExpress DevExpress.XtraGrid.Columns.LayoutViewColumn, written from this project's callers.
namespace DevExpress.XtraGrid.Columns
{
    /// <summary>A column of a card view, placed on the card by its LayoutViewField.</summary>
    public class LayoutViewColumn : GridColumn
    {
        public DevExpress.XtraGrid.Views.Layout.LayoutViewField LayoutViewField { get; set; }
    }
}
