// Stand-in for DevExpress DevExpress.XtraReports.UI.XtraReport, written from this project's callers.
using System.ComponentModel;
using System.IO;

namespace DevExpress.XtraReports.UI
{
    /// <summary>A report layout (.repx) that DevExpress renders. The stand-in keeps the layout it is given and,
    /// asked to export, writes a PDF that names the layout; it renders no report content.</summary>
    public class XtraReport : Component
    {
        byte[] layout = new byte[0];

        public string XmlDataPath { get; set; }
        public object DataSource { get; set; }
        public string DataMember { get; set; }
        public XRWatermark Watermark { get; } = new XRWatermark();

        public static XtraReport FromStream(Stream stream, bool loadState)
        {
            var r = new XtraReport();
            using (var copy = new MemoryStream()) { stream.CopyTo(copy); r.layout = copy.ToArray(); }
            return r;
        }

        public void ExportToPdf(string path)
        {
            var headers = new System.Collections.Generic.List<string> { "Report" };
            var rows = new System.Collections.Generic.List<object[]> { new object[] { "layout: " + layout.Length + " bytes" }, new object[] { Watermark.Text ?? "" } };
            DevExpress.XtraPrinting.TablePrinter.WritePdf(path, headers, rows);
        }
    }
}
