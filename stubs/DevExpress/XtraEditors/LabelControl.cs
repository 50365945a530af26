// Stand-in for DevExpress DevExpress.XtraEditors.LabelControl, written from this project's callers.
using System;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.Utils;

namespace DevExpress.XtraEditors
{
    /// <summary>A WinForms Label whose Appearance sets its font, colours and text alignment.</summary>
    public class LabelControl : Label
    {
        readonly AppearanceObject appearance = new AppearanceObject();
        LabelAutoSizeMode autoSizeMode = LabelAutoSizeMode.Default;

        public LabelControl()
        {
            appearance.Changed += (s, e) => ApplyAppearance();
            TextAlign = ContentAlignment.MiddleLeft;
            AutoSize = false;
        }

        void ApplyAppearance()
        {
            appearance.ApplyTo(this);
            var t = appearance.TextOptions;
            var a = t.ToContentAlignment();
            if (t.VAlignment == VertAlignment.Default && !(autoSizeMode == LabelAutoSizeMode.None))
                a = t.HAlignment == HorzAlignment.Center ? ContentAlignment.TopCenter : t.HAlignment == HorzAlignment.Far ? ContentAlignment.TopRight : ContentAlignment.TopLeft;
            TextAlign = a;
            FitText();
        }

        public AppearanceObject Appearance { get { return appearance; } }

        public LabelAutoSizeMode AutoSizeMode
        {
            get { return autoSizeMode; }
            set { autoSizeMode = value; FitText(); }
        }

        public IStyleController StyleController { get; set; }

        public bool ShowToolTips { get; set; } = true;

        protected override void OnTextChanged(EventArgs e)
        {
            base.OnTextChanged(e);
            FitText();
        }

        void FitText()
        {
            if (autoSizeMode == LabelAutoSizeMode.None || !IsHandleCreated && string.IsNullOrEmpty(Text)) return;
            Size s = TextRenderer.MeasureText(Text ?? "", Font);
            if (autoSizeMode == LabelAutoSizeMode.Vertical) Size = new Size(Width, TextRenderer.MeasureText(Text ?? "", Font, new Size(Width, int.MaxValue), TextFormatFlags.WordBreak).Height);
            else Size = s;
        }

        bool lineVisible;

        /// <summary>Draws a line beside the text (LineLocation says where).</summary>
        public bool LineVisible { get { return lineVisible; } set { lineVisible = value; Invalidate(); } }
        public LineLocation LineLocation { get; set; }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (!lineVisible) return;
            int y = LineLocation == LineLocation.Top ? 0 : LineLocation == LineLocation.Bottom ? Height - 1 : Height / 2;
            int x = LineLocation == LineLocation.Top || LineLocation == LineLocation.Bottom ? 0 : TextRenderer.MeasureText(Text ?? "", Font).Width + 4;
            using (var pen = new Pen(SystemColors.ControlDark)) e.Graphics.DrawLine(pen, x, y, Width, y);
        }

        public ImageAlignToText ImageAlignToText { get; set; }

    }
}
