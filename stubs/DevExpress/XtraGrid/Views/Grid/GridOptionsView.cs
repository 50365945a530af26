// Stand-in for DevExpress DevExpress.XtraGrid.Views.Grid.GridOptionsView, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Grid
{
    public class GridOptionsView
    {
        internal System.Action Changed;
        bool columnAutoWidth = true, showIndicator = true, showColumnHeaders = true;

        public bool ColumnAutoWidth { get { return columnAutoWidth; } set { columnAutoWidth = value; Changed?.Invoke(); } }
        internal bool ShowIndicator { get { return showIndicator; } set { showIndicator = value; Changed?.Invoke(); } }
        public bool ShowColumnHeaders { get { return showColumnHeaders; } set { showColumnHeaders = value; Changed?.Invoke(); } }
        public bool ShowGroupPanel { get; set; } = true;
        public bool ShowFooter { get; set; }
        public bool ShowAutoFilterRow { get; set; }
        public bool EnableAppearanceEvenRow { get; set; }
        public bool EnableAppearanceOddRow { get; set; }
        public bool ShowViewCaption { get; set; }
        public bool ShowPreview { get; set; }
        public bool AutoCalcPreviewLineCount { get; set; }
        public DevExpress.Utils.DefaultBoolean ColumnHeaderAutoHeight { get; set; } = DevExpress.Utils.DefaultBoolean.Default;
        public GridBestFitMode BestFitMode { get; set; }
        public GroupFooterShowMode GroupFooterShowMode { get; set; }
        public DevExpress.XtraGrid.Views.Base.ShowButtonModeEnum ShowButtonMode { get; set; }

        public DevExpress.Utils.DefaultBoolean ShowPreviewRowLines { get; set; }
        public bool ShowGroupedColumns { get; set; }
        public DevExpress.Utils.DefaultBoolean ShowErrorPanel { get; set; } = DevExpress.Utils.DefaultBoolean.Default;
        public NewItemRowPosition NewItemRowPosition { get; set; }

        public DevExpress.Utils.DefaultBoolean ShowHorizontalLines { get; set; }

    }
}
