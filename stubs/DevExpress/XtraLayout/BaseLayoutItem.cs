// Stand-in for DevExpress DevExpress.XtraLayout.BaseLayoutItem, written from this project's callers.
using System.ComponentModel;
using System.Drawing;
using DevExpress.Utils;
using DevExpress.XtraLayout.Utils;

namespace DevExpress.XtraLayout
{
    /// <summary>A cell of a LayoutControl: its place (Location, Size) in its group, a caption and a visibility.</summary>
    public class BaseLayoutItem : Component, ISupportInitialize
    {
        Point location;
        Size size;
        string text = "";
        bool textVisible = true;
        LayoutVisibility visibility = LayoutVisibility.Always;
        readonly AppearanceObject appearanceItemCaption = new AppearanceObject();

        public BaseLayoutItem()
        {
            appearanceItemCaption.Changed += (s, e) => Relayout();
        }

        /// <summary>The group that holds this item.</summary>
        public LayoutControlGroup Parent { get; internal set; }

        /// <summary>The LayoutControl the item is shown in.</summary>
        internal virtual LayoutControl Owner { get { return Parent == null ? null : Parent.Owner; } }

        internal void Relayout()
        {
            var owner = Owner;
            if (owner != null) owner.PerformLayout();
        }

        public string Name { get; set; }
        public string Text { get { return text; } set { text = value ?? ""; Relayout(); } }
        public string CustomizationFormText { get; set; }
        public Point Location { get { return location; } set { location = value; Relayout(); } }
        public Size Size { get { return size; } set { size = value; Relayout(); } }
        public int Width { get { return size.Width; } set { Size = new Size(value, size.Height); } }
        public int Height { get { return size.Height; } set { Size = new Size(size.Width, value); } }
        public Size MinSize { get; set; }
        public Size MaxSize { get; set; }
        public SizeConstraintsType SizeConstraintsType { get; set; }
        public Size TextSize { get; set; }
        public bool TextVisible { get { return textVisible; } set { textVisible = value; Relayout(); } }
        public int TextToControlDistance { get; set; } = 5;
        public TextAlignModeItem TextAlignMode { get; set; }
        public Locations TextLocation { get; set; }
        public LayoutVisibility Visibility { get { return visibility; } set { visibility = value; Relayout(); } }

        /// <summary>Whether the item is shown (its visibility and its groups').</summary>
        public bool Visible { get { return visibility == LayoutVisibility.Always && (Parent == null || Parent.Visible); } }

        public Padding Padding { get; set; } = new Padding(2);
        public Padding Spacing { get; set; }
        public bool AllowHotTrack { get; set; }
        public AppearanceObject AppearanceItemCaption { get { return appearanceItemCaption; } }
        public object Tag { get; set; }

        /// <summary>Places the item's controls inside the given rectangle (LayoutControl coordinates).</summary>
        internal virtual void Arrange(LayoutControl owner, Rectangle bounds, bool visible) { }

        public void BeginInit() { }
        public void EndInit() { Relayout(); }
    }
}
