// Stand-in for DevExpress DevExpress.XtraBars.BarItemAppearances, written from this project's callers.
using System.Drawing;
using DevExpress.Utils;

namespace DevExpress.XtraBars
{
    /// <summary>How a bar item looks; SetFont sets the font of its caption.</summary>
    public class BarItemAppearances
    {
        public AppearanceObject Normal { get; } = new AppearanceObject();

        public void SetFont(Font font) { Normal.Font = font; }
    }
}
