// Stand-in for DevExpress DevExpress.XtraEditors.Controls.ButtonPredefines, written from this project's callers.
namespace DevExpress.XtraEditors.Controls
{
    public enum ButtonPredefines { Glyph, Close, Right, Left, Up, Down, Ellipsis, Combo, OK, Plus, Minus, Undo, Delete, Search, Clear, Separator, DropDown }
}
