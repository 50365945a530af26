// Stand-in for DevExpress DevExpress.XtraWaitForm.ProgressPanel, written from this project's callers.
using System.Drawing;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraEditors;

namespace DevExpress.XtraWaitForm
{
    /// <summary>A "please wait" panel: a marquee bar with a caption and a description above it.</summary>
    public class ProgressPanel : Control
    {
        readonly AppearanceObject appearance = new AppearanceObject();
        readonly Label caption = new Label { Dock = DockStyle.Top, AutoSize = false, Height = 18, Font = new Font(Control.DefaultFont, FontStyle.Bold) };
        readonly Label description = new Label { Dock = DockStyle.Top, AutoSize = false, Height = 16 };
        readonly ProgressBar bar = new ProgressBar { Dock = DockStyle.Top, Style = ProgressBarStyle.Marquee, Height = 8 };
        bool showCaption = true, showDescription = true;

        public ProgressPanel()
        {
            appearance.Changed += (s, e) => appearance.ApplyTo(this);
            AppearanceCaption.Changed += (s, e) => AppearanceCaption.ApplyTo(caption);
            AppearanceDescription.Changed += (s, e) => AppearanceDescription.ApplyTo(description);
            SetStyle(ControlStyles.SupportsTransparentBackColor, true);
            Controls.Add(bar);
            Controls.Add(description);
            Controls.Add(caption);
            caption.Text = "Please Wait";
            description.Text = "Loading ...";
        }

        public AppearanceObject Appearance { get { return appearance; } }
        public AppearanceObject AppearanceCaption { get; } = new AppearanceObject();
        public AppearanceObject AppearanceDescription { get; } = new AppearanceObject();
        public bool AutoHeight { get; set; }
        public int BarAnimationElementThickness { get { return bar.Height; } set { bar.Height = value * 4; } }
        public bool ShowCaption { get { return showCaption; } set { showCaption = value; caption.Visible = value; } }
        public bool ShowDescription { get { return showDescription; } set { showDescription = value; description.Visible = value; } }
        public bool ShowToolTips { get; set; }
        public IStyleController StyleController { get; set; }
        public string Caption { get { return caption.Text; } set { caption.Text = value; } }
        public string Description { get { return description.Text; } set { description.Text = value; } }
        public DevExpress.LookAndFeel.UserLookAndFeel LookAndFeel { get; } = new DevExpress.LookAndFeel.UserLookAndFeel();

    }
}
