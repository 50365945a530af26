// Stand-in for DevExpress DevExpress.XtraEditors.IStyleController, written from this project's callers.
namespace DevExpress.XtraEditors
{
    /// <summary>What a control's StyleController may be (a LayoutControl or a StyleController component).</summary>
    public interface IStyleController
    {
    }
}
