// Stand-in for DevExpress DevExpress.XtraBars.BarOptions, written from this project's callers.
namespace DevExpress.XtraBars
{
    /// <summary>Settings of a bar that the designers set.</summary>
    public class BarOptions
    {
        public bool DrawDragBorder { get; set; } = true;
        public bool UseWholeRow { get; set; }
        public bool MultiLine { get; set; }
        public bool AllowQuickCustomization { get; set; } = true;
    }
}
