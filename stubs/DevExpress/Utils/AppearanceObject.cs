// Stand-in for DevExpress DevExpress.Utils.AppearanceObject, written from this project's callers.
using System;
using System.Drawing;

namespace DevExpress.Utils
{
    /// <summary>Colours, font and text placement of a control or of a part of one. Owners listen to Changed and apply it.</summary>
    public class AppearanceObject
    {
        Font font;
        Color foreColor = Color.Empty, backColor = Color.Empty, backColor2 = Color.Empty, borderColor = Color.Empty;
        Image image;
        readonly TextOptions textOptions = new TextOptions();
        readonly AppearanceOptions options = new AppearanceOptions();

        public event EventHandler Changed;

        public AppearanceObject()
        {
            textOptions.Changed += (s, e) => OnChanged();
        }

        protected void OnChanged() { Changed?.Invoke(this, EventArgs.Empty); }

        public Font Font { get { return font; } set { font = value; OnChanged(); } }
        public Color ForeColor { get { return foreColor; } set { foreColor = value; OnChanged(); } }
        public Color BackColor { get { return backColor; } set { backColor = value; OnChanged(); } }
        public Color BackColor2 { get { return backColor2; } set { backColor2 = value; OnChanged(); } }
        public Color BorderColor { get { return borderColor; } set { borderColor = value; OnChanged(); } }
        public Image Image { get { return image; } set { image = value; OnChanged(); } }
        FontStyle fontStyleDelta;
        /// <summary>Styles added to the font the owner already has.</summary>
        public FontStyle FontStyleDelta { get { return fontStyleDelta; } set { fontStyleDelta = value; OnChanged(); } }
        public TextOptions TextOptions { get { return textOptions; } }
        public AppearanceOptions Options { get { return options; } }

        /// <summary>Copies the set values onto a WinForms control.</summary>
        internal void ApplyTo(System.Windows.Forms.Control control)
        {
            if (control == null) return;
            if (font != null) control.Font = font;
            if (fontStyleDelta != FontStyle.Regular) control.Font = new Font(control.Font, control.Font.Style | fontStyleDelta);
            if (!foreColor.IsEmpty) control.ForeColor = foreColor;
            if (!backColor.IsEmpty)
            {
                try { control.BackColor = backColor; } catch (ArgumentException) { }
            }
        }

        /// <summary>Copies the set values onto a grid cell style.</summary>
        internal void ApplyTo(System.Windows.Forms.DataGridViewCellStyle style)
        {
            if (style == null) return;
            if (font != null) style.Font = font;
            if (!foreColor.IsEmpty) style.ForeColor = foreColor;
            if (!backColor.IsEmpty && backColor.A == 255) style.BackColor = backColor;
        }

        public void Assign(AppearanceObject source)
        {
            if (source == null) return;
            font = source.font; foreColor = source.foreColor; backColor = source.backColor;
            backColor2 = source.backColor2; borderColor = source.borderColor; image = source.image;
            OnChanged();
        }

        public void Reset()
        {
            font = null; foreColor = backColor = backColor2 = borderColor = Color.Empty; image = null;
            OnChanged();
        }



        /// <summary>Fills the bounds with BackColor.</summary>
        public void DrawBackground(GraphicsCache cache, Rectangle bounds)
        {
            using (var b = new SolidBrush(backColor.IsEmpty ? SystemColors.Window : backColor)) cache.Graphics.FillRectangle(b, bounds);
        }

    }
}
