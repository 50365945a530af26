// Stand-in for DevExpress DevExpress.XtraDataLayout.DataLayoutControl, written from this project's callers.
namespace DevExpress.XtraDataLayout
{
    /// <summary>A LayoutControl bound to a data source.</summary>
    public class DataLayoutControl : DevExpress.XtraLayout.LayoutControl
    {
        public object DataSource { get; set; }
    }
}
