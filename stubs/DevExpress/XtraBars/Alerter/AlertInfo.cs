// Stand-in for DevExpress DevExpress.XtraBars.Alerter.AlertInfo, written from this project's callers.
using System.Drawing;

namespace DevExpress.XtraBars.Alerter
{
    /// <summary>What an alert window shows.</summary>
    public class AlertInfo
    {
        public AlertInfo(string caption, string text) { Caption = caption; Text = text; }
        public AlertInfo(string caption, string text, Image image) : this(caption, text) { Image = image; }

        public string Caption { get; set; }
        public string Text { get; set; }
        public Image Image { get; set; }
        public object Tag { get; set; }
    }
}
