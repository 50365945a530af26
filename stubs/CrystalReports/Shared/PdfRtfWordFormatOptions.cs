// Stand-in for Crystal Reports CrystalDecisions.Shared.PdfRtfWordFormatOptions, written from this project's callers.
namespace CrystalDecisions.Shared
{
    /// <summary>Page options of a PDF, RTF or Word export (the callers set none).</summary>
    public class PdfRtfWordFormatOptions
    {
    }
}
