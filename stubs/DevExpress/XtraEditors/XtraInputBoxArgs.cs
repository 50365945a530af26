// Stand-in for DevExpress DevExpress.XtraEditors.XtraInputBoxArgs, written from this project's callers.
namespace DevExpress.XtraEditors
{
    /// <summary>What XtraInputBox asks: caption, prompt, default answer and the editor to answer with.</summary>
    public class XtraInputBoxArgs
    {
        public string Caption { get; set; }
        public string Prompt { get; set; }
        internal object DefaultResponse { get; set; }
        public BaseEdit Editor { get; set; }
        public System.Windows.Forms.IWin32Window Owner { get; set; }
    }
}
