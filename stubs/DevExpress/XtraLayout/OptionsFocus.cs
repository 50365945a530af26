// Stand-in for DevExpress DevExpress.XtraLayout.OptionsFocus, written from this project's callers.
namespace DevExpress.XtraLayout
{
    public class OptionsFocus
    {
        public bool EnableAutoTabOrder { get; set; } = true;
    }
}
