// Stand-in for DevExpress DevExpress.Spreadsheet.DocumentFormat, written from this project's callers.
namespace DevExpress.Spreadsheet
{
    public enum DocumentFormat { Undefined, Xlsx, Xls, Csv, Text }
}
