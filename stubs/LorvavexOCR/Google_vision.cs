// Plain stand-in for the OCR wrapper's Google Vision client, written from this project's callers.
using System.Drawing;

namespace LORVAVEX.OCR
{
    public static class Google_vision
    {
        /// <summary>The text read from the image: the cloud service is not reached, so it reads none.</summary>
        public static string GetText(Image image)
        {
            return string.Empty;
        }
    }
}
