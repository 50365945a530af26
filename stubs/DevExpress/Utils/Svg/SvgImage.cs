// Stand-in for DevExpress DevExpress.Utils.Svg.SvgImage, written from this project's callers.
using System;

namespace DevExpress.Utils.Svg
{
    /// <summary>A vector image from a form's resources; the stand-in draws none (missing art is blank).</summary>
    [Serializable]
    public class SvgImage
    {
    }
}
