// Stand-in for DevExpress DevExpress.XtraLayout.OptionsItemText, written from this project's callers.
namespace DevExpress.XtraLayout
{
    public class OptionsItemText
    {
        public int TextToControlDistance { get; set; } = 5;
        public TextAlignModeGroup TextAlignMode { get; set; }
    }
}
