// Stand-in for DevExpress DevExpress.XtraLayout.OptionsCustomizationForm, written from this project's callers.
using System.Drawing;

namespace DevExpress.XtraLayout
{
    public class OptionsCustomizationForm
    {
        public Rectangle? DesignTimeCustomizationFormPositionAndSize { get; set; }
    }
}
