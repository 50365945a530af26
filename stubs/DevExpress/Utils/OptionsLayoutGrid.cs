// Stand-in for DevExpress DevExpress.Utils.OptionsLayoutGrid, written from this project's callers.
namespace DevExpress.Utils
{
    public class OptionsLayoutGrid : OptionsLayoutBase
    {
        public bool StoreAppearance { get; set; }
        public bool StoreAllOptions { get; set; }
        public bool StoreDataSettings { get; set; } = true;
        public bool StoreVisualOptions { get; set; } = true;
    }
}
