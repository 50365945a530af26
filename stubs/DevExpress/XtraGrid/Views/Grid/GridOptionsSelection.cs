// Stand-in for DevExpress DevExpress.XtraGrid.Views.Grid.GridOptionsSelection, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Grid
{
    public class GridOptionsSelection
    {
        internal System.Action Changed;
        bool multiSelect;

        public bool MultiSelect { get { return multiSelect; } set { multiSelect = value; Changed?.Invoke(); } }
        public bool EnableAppearanceFocusedCell { get; set; } = true;
        public bool EnableAppearanceFocusedRow { get; set; } = true;
        GridMultiSelectMode multiSelectMode;

        public GridMultiSelectMode MultiSelectMode { get { return multiSelectMode; } set { multiSelectMode = value; Changed?.Invoke(); } }
        public DevExpress.Utils.DefaultBoolean ShowCheckBoxSelectorInGroupRow { get; set; } = DevExpress.Utils.DefaultBoolean.Default;
        public bool EnableAppearanceHideSelection { get; set; } = true;

        public DevExpress.Utils.DefaultBoolean ShowCheckBoxSelectorInPrintExport { get; set; }
        public DevExpress.Utils.DefaultBoolean ShowCheckBoxSelectorInColumnHeader { get; set; }
        public int CheckBoxSelectorColumnWidth { get; set; }

    }
}
