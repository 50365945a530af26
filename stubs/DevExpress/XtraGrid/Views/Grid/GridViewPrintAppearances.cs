// Stand-in for DevExpress DevExpress.XtraGrid.Views.Grid.GridViewPrintAppearances, written from this project's callers.
using DevExpress.Utils;

namespace DevExpress.XtraGrid.Views.Grid
{
    /// <summary>The appearances a grid view prints with.</summary>
    public class GridViewPrintAppearances
    {
        public AppearanceObject Row { get; } = new AppearanceObject();
        internal AppearanceObject EvenRow { get; } = new AppearanceObject();
        internal AppearanceObject OddRow { get; } = new AppearanceObject();
        public AppearanceObject HeaderPanel { get; } = new AppearanceObject();
        public AppearanceObject FooterPanel { get; } = new AppearanceObject();
        public AppearanceObject GroupRow { get; } = new AppearanceObject();
        public AppearanceObject Lines { get; } = new AppearanceObject();
        public AppearanceObject GroupFooter { get; } = new AppearanceObject();

        public AppearanceObject Preview { get; } = new AppearanceObject();

    }
}
