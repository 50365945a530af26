// Stand-in for DevExpress DevExpress.XtraGrid.Views.Grid.GridOptionsMenu, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Grid
{
    /// <summary>Which context menus a grid view offers (the stand-in offers none).</summary>
    public class GridOptionsMenu
    {
        public bool EnableGroupPanelMenu { get; set; } = true;
        public DevExpress.Utils.DefaultBoolean ShowAddNewSummaryItem { get; set; } = DevExpress.Utils.DefaultBoolean.Default;
        public bool ShowAutoFilterRowItem { get; set; } = true;
        public bool ShowFooterItem { get; set; }
        public bool ShowGroupSortSummaryItems { get; set; } = true;
    }
}
