// Stand-in for DevExpress DevExpress.XtraPrinting.XtraPageSettingsBase, written from this project's callers: the
// orientation, margins and paper of a printout.
using System.Drawing.Printing;

namespace DevExpress.XtraPrinting
{
    public class XtraPageSettingsBase
    {
        public bool Landscape { get; set; }
        public int TopMargin { get; set; }
        public int BottomMargin { get; set; }
        public int LeftMargin { get; set; }
        public int RightMargin { get; set; }
        public float TopMarginF { get; set; }
        public float BottomMarginF { get; set; }
        public float LeftMarginF { get; set; }
        public float RightMarginF { get; set; }
        public PaperKind PaperKind { get; set; }
    }
}
