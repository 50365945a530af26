// Stand-in for SpreadsheetGear.FileFormat, written from this project's callers.
// Whatever format is asked for, the stand-in writes the Open XML (.xlsx) layout through ClosedXML.
namespace SpreadsheetGear
{
    public enum FileFormat { Excel8, OpenXMLWorkbook }
}
