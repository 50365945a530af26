// Stand-in for DevExpress the Title/Contents/Footer parts of DevExpress.Utils.SuperToolTipSetupArgs, written from this project's callers.
namespace DevExpress.Utils
{
    public class ToolTipItemText
    {
        public string Text { get; set; }
    }
}
