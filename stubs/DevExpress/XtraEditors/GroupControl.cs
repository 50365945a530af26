// Stand-in for DevExpress DevExpress.XtraEditors.GroupControl, written from this project's callers.
using System.Windows.Forms;
using DevExpress.Utils;

namespace DevExpress.XtraEditors
{
    /// <summary>A WinForms GroupBox: a frame with a caption around its controls.</summary>
    public class GroupControl : GroupBox, System.ComponentModel.ISupportInitialize
    {
        public void BeginInit() { SuspendLayout(); }

        public void EndInit() { ResumeLayout(true); }

        readonly AppearanceObject appearance = new AppearanceObject();
        readonly AppearanceObject appearanceCaption = new AppearanceObject();

        public GroupControl()
        {
            appearance.Changed += (s, e) => appearance.ApplyTo(this);
            appearanceCaption.Changed += (s, e) => { if (appearanceCaption.Font != null) Font = appearanceCaption.Font; if (!appearanceCaption.ForeColor.IsEmpty) ForeColor = appearanceCaption.ForeColor; };
        }

        public AppearanceObject Appearance { get { return appearance; } }
        public AppearanceObject AppearanceCaption { get { return appearanceCaption; } }
        public Controls.BorderStyles BorderStyle { get; set; }
        public ToolTipController ToolTipController { get; set; }

        public GroupStyle GroupStyle { get; set; }
        public GroupCaptionImageOptions CaptionImageOptions { get; } = new GroupCaptionImageOptions();

    }
}
