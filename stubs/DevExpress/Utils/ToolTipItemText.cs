// Stand-in for DevExpress DevExpress.Utils.ToolTipItemText (the Title, Contents and Footer of SuperToolTipSetupArgs), written from this project's callers.
namespace DevExpress.Utils
{
    public class ToolTipItemText
    {
        public string Text { get; set; }
    }
}
