// Plain stand-in for the OCR wrapper's OcrGeneral, written from this project's callers.
namespace LORVAVEX.OCR
{
    public static class OcrGeneral
    {
        /// <summary>The OCR engines a caller can choose.</summary>
        public enum OcrType
        {
            IronOcr,
            GoogleVision
        }
    }
}
