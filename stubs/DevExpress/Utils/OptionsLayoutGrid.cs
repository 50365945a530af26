// Stand-in for DevExpress DevExpress.Utils.OptionsLayoutGrid, written from this project's callers.
namespace DevExpress.Utils
{
    public class OptionsLayoutGrid : OptionsLayoutBase
    {
        public bool StoreAppearance { get; set; }
    }
}
