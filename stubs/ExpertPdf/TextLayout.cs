// Stand-in for ExpertPdf's TextLayout, written from this project's callers.
namespace ExpertPdf
{
    /// <summary>How PdfToTextConverter lays out a page's lines.</summary>
    public enum TextLayout
    {
        /// <summary>Each word stands in the column that its place on the page gives, so that fixed columns can be read.</summary>
        PreserveLayout,
        /// <summary>The words of a line are joined by single spaces.</summary>
        SingleString,
    }
}
