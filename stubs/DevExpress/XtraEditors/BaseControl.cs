// Stand-in for DevExpress DevExpress.XtraEditors.BaseControl, written from this project's callers.
using System;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.Utils;

namespace DevExpress.XtraEditors
{
    /// <summary>Base of the editors: a control that hosts one WinForms control filling it and passes its
    /// clicks, mouse and keys on as its own events.</summary>
    public class BaseControl : Control
    {
        static readonly ToolTip toolTips = new ToolTip();
        readonly AppearanceObject appearance = new AppearanceObject();
        Control inner;
        string toolTip;

        public BaseControl()
        {
            appearance.Changed += (s, e) => appearance.ApplyTo(this);
            SetStyle(ControlStyles.SupportsTransparentBackColor, true);
        }

        /// <summary>The WinForms control doing the work.</summary>
        protected internal Control Inner { get { return inner; } }

        protected void Host(Control control)
        {
            if (inner != null) Controls.Remove(inner);
            inner = control;
            if (control == null) return;
            control.Dock = DockStyle.Fill;
            control.Click += (s, e) => OnClick(e);
            control.DoubleClick += (s, e) => OnDoubleClick(e);
            control.MouseDown += (s, e) => OnMouseDown(e);
            control.MouseUp += (s, e) => OnMouseUp(e);
            control.MouseMove += (s, e) => OnMouseMove(e);
            control.KeyDown += (s, e) => OnKeyDown(e);
            control.KeyUp += (s, e) => OnKeyUp(e);
            control.KeyPress += (s, e) => OnKeyPress(e);
            control.Validating += (s, e) => OnValidating(e);
            control.Validated += (s, e) => OnValidated(e);
            control.GotFocus += (s, e) => OnGotFocus(e);
            control.LostFocus += (s, e) => OnLostFocus(e);
            if (toolTip != null) toolTips.SetToolTip(control, toolTip);
            Controls.Add(control);
        }

        protected override void OnGotFocus(EventArgs e)
        {
            if (inner != null && !inner.Focused && inner.CanFocus) inner.Focus();
            base.OnGotFocus(e);
        }

        public override bool Focused { get { return base.Focused || inner != null && inner.ContainsFocus; } }

        public AppearanceObject Appearance { get { return appearance; } }

        public IStyleController StyleController { get; set; }

        /// <summary>The bar manager or ribbon whose look the editor's menus take.</summary>
        public object MenuManager { get; set; }

        public bool ShowToolTips { get; set; } = true;

        public string ToolTip
        {
            get { return toolTip; }
            set
            {
                toolTip = value;
                toolTips.SetToolTip(this, value);
                if (inner != null) toolTips.SetToolTip(inner, value);
            }
        }

        public Controls.BorderStyles BorderStyle { get; set; }

        SuperToolTip superTip;

        /// <summary>A tooltip of several lines, shown as its text.</summary>
        public SuperToolTip SuperTip
        {
            get { return superTip; }
            set { superTip = value; ToolTip = value == null ? null : value.ToString(); }
        }


        public ToolTipController ToolTipController { get; set; }


        public string ToolTipTitle { get; set; }
        public ToolTipIconType ToolTipIconType { get; set; }
        public DevExpress.LookAndFeel.UserLookAndFeel LookAndFeel { get; } = new DevExpress.LookAndFeel.UserLookAndFeel();

    }
}
