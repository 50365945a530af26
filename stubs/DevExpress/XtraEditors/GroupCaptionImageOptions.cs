// Stand-in for DevExpress DevExpress.XtraEditors.GroupCaptionImageOptions, written from this project's callers.
namespace DevExpress.XtraEditors
{
    public class GroupCaptionImageOptions
    {
        public System.Drawing.Image Image { get; set; }
    }
}
