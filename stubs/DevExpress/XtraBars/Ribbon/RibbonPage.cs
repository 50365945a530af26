// Stand-in for DevExpress DevExpress.XtraBars.Ribbon.RibbonPage, written from this project's callers.
using System.ComponentModel;

namespace DevExpress.XtraBars.Ribbon
{
    /// <summary>A tab of a ribbon holding groups of items.</summary>
    public class RibbonPage : Component
    {
        readonly RibbonPageGroupCollection groups;
        string text = "";
        bool visible = true;

        public RibbonPage() { groups = new RibbonPageGroupCollection(this); }
        public RibbonPage(string text) : this() { this.text = text; }

        internal RibbonControl Ribbon { get; set; }
        internal void Refresh() { if (Ribbon != null) Ribbon.Build(); }

        public RibbonPageGroupCollection Groups { get { return groups; } }
        public string Name { get; set; }
        public string Text { get { return text; } set { text = value ?? ""; Refresh(); } }
        public bool Visible { get { return visible; } set { visible = value; Refresh(); } }
        public object Tag { get; set; }
        public RibbonPageCategory Category { get; internal set; }
    }
}
