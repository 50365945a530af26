// Stand-in for DevExpress DevExpress.LookAndFeel.UserLookAndFeel, written from this project's callers.
namespace DevExpress.LookAndFeel
{
    /// <summary>The skin settings of a control or of the application; the stand-in draws WinForms' own look whatever they say.</summary>
    public class UserLookAndFeel
    {
        public static UserLookAndFeel Default { get; } = new UserLookAndFeel();

        public string SkinName { get; set; } = "";
        public LookAndFeelStyle Style { get; set; } = LookAndFeelStyle.Skin;
        public bool UseDefaultLookAndFeel { get; set; } = true;
        public bool UseWindowsXPTheme { get; set; }
    }
}
