// Stand-in for DevExpress DevExpress.XtraGrid.Views.Grid.GridViewAppearances, written from this project's callers.
using DevExpress.Utils;

namespace DevExpress.XtraGrid.Views.Grid
{
    /// <summary>The appearances of the parts of a GridView.</summary>
    public class GridViewAppearances
    {
        internal System.Action Changed;

        public GridViewAppearances()
        {
            foreach (var a in new[] { Row, EvenRow, OddRow, FocusedRow, SelectedRow, HeaderPanel })
                a.Changed += (s, e) => Changed?.Invoke();
        }

        public AppearanceObject Row { get; } = new AppearanceObject();
        internal AppearanceObject EvenRow { get; } = new AppearanceObject();
        internal AppearanceObject OddRow { get; } = new AppearanceObject();
        public AppearanceObject FocusedRow { get; } = new AppearanceObject();
        public AppearanceObject SelectedRow { get; } = new AppearanceObject();
        public AppearanceObject HeaderPanel { get; } = new AppearanceObject();
        public AppearanceObject GroupRow { get; } = new AppearanceObject();
        public AppearanceObject Preview { get; } = new AppearanceObject();
        public AppearanceObject ViewCaption { get; } = new AppearanceObject();
        public AppearanceObject VertLine { get; } = new AppearanceObject();
        public AppearanceObject HorzLine { get; } = new AppearanceObject();
    }
}
