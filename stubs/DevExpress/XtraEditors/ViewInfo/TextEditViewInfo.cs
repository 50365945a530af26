// Stand-in for DevExpress DevExpress.XtraEditors.ViewInfo.TextEditViewInfo, written from this project's callers.
namespace DevExpress.XtraEditors.ViewInfo
{
    public class TextEditViewInfo
    {
        /// <summary>An image drawn beside the cell's text.</summary>
        public System.Drawing.Image ContextImage { get; set; }
        public void CalcViewInfo() { }
        public void CalcViewInfo(System.Drawing.Graphics g) { }
    }
}
