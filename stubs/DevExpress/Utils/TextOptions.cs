// Stand-in for DevExpress DevExpress.Utils.TextOptions, written from this project's callers.
namespace DevExpress.Utils
{
    /// <summary>Text placement of an appearance; owners read it when they lay out or draw text.</summary>
    public class TextOptions
    {
        HorzAlignment hAlignment;
        VertAlignment vAlignment;
        WordWrap wordWrap;
        internal event System.EventHandler Changed;

        public HorzAlignment HAlignment { get { return hAlignment; } set { hAlignment = value; Changed?.Invoke(this, System.EventArgs.Empty); } }
        public VertAlignment VAlignment { get { return vAlignment; } set { vAlignment = value; Changed?.Invoke(this, System.EventArgs.Empty); } }
        public WordWrap WordWrap { get { return wordWrap; } set { wordWrap = value; Changed?.Invoke(this, System.EventArgs.Empty); } }
        public Trimming Trimming { get; set; }

        /// <summary>The WinForms alignment that these options stand for.</summary>
        internal System.Drawing.ContentAlignment ToContentAlignment()
        {
            int col = hAlignment == HorzAlignment.Center ? 1 : hAlignment == HorzAlignment.Far ? 2 : 0;
            int row = vAlignment == VertAlignment.Center || vAlignment == VertAlignment.Default ? 1 : vAlignment == VertAlignment.Bottom ? 2 : 0;
            return (System.Drawing.ContentAlignment)(1 << (row * 4 + col));
        }
    }
}
