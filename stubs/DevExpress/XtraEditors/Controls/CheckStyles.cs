// Stand-in for DevExpress DevExpress.XtraEditors.Controls.CheckStyles, written from this project's callers.
namespace DevExpress.XtraEditors.Controls
{
    public enum CheckStyles { Standard, Default, Glyph16, Style1, Style2, Style6, Style14, Style15, Style16, UserDefined, Radio, Custom, Style, Glyph, X }
}
