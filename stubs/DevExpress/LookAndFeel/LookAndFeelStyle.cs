// Stand-in for DevExpress DevExpress.LookAndFeel.LookAndFeelStyle, written from this project's callers.
namespace DevExpress.LookAndFeel
{
    public enum LookAndFeelStyle { Flat, UltraFlat, Skin }
}
