// Stand-in for DevExpress DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit, written from this project's callers.
namespace DevExpress.XtraEditors.Repository
{
    /// <summary>A check box's caption and the values that stand for checked and unchecked.</summary>
    public class RepositoryItemCheckEdit : RepositoryItem
    {
        string caption = "";
        object valueChecked = true, valueUnchecked = false;

        public DevExpress.XtraEditors.Controls.CheckStyles CheckStyle { get; set; }
        public DevExpress.XtraEditors.Controls.StyleIndeterminate NullStyle { get; set; }
        public DevExpress.Utils.HorzAlignment GlyphAlignment { get; set; }
        public CheckEditImageOptions ImageOptions { get; } = new CheckEditImageOptions();
        public System.Drawing.Image PictureChecked { get { return ImageOptions.ImageChecked; } set { ImageOptions.ImageChecked = value; } }
        public System.Drawing.Image PictureUnchecked { get { return ImageOptions.ImageUnchecked; } set { ImageOptions.ImageUnchecked = value; } }
        public System.Drawing.Image PictureGrayed { get { return ImageOptions.ImageGrayed; } set { ImageOptions.ImageGrayed = value; } }
        public string DisplayValueChecked { get; set; }
        public string DisplayValueUnchecked { get; set; }
        public string DisplayValueGrayed { get; set; }
        public string Caption { get { return caption; } set { caption = value; Refresh(); } }
        public object ValueChecked { get { return valueChecked; } set { valueChecked = value; Refresh(); } }
        public object ValueUnchecked { get { return valueUnchecked; } set { valueUnchecked = value; Refresh(); } }
        public bool AutoWidth { get; set; }

        public event System.EventHandler CheckedChanged;

        internal void RaiseCheckedChanged(object sender) { CheckedChanged?.Invoke(sender, System.EventArgs.Empty); }

    }
}
