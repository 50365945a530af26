// Plain stand-in for the OCR wrapper's IronOCR engine, written from this project's callers.
using System.Drawing;

namespace LORVAVEX.OCR
{
    public static class Iron_ocr
    {
        /// <summary>The text read from the image: the engine is not here, so it reads none.</summary>
        public static string GetText(Image image, bool improveImage)
        {
            return string.Empty;
        }
    }
}
