// Stand-in for DevExpress DevExpress.XtraEditors.Controls.ConvertEditValueEventHandler, written from this project's callers.
namespace DevExpress.XtraEditors.Controls
{
    public delegate void ConvertEditValueEventHandler(object sender, ConvertEditValueEventArgs e);
}
