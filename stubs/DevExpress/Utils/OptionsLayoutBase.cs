// Stand-in for DevExpress DevExpress.Utils.OptionsLayoutBase, written from this project's callers.
namespace DevExpress.Utils
{
    /// <summary>Which parts of a layout are saved and restored.</summary>
    public class OptionsLayoutBase
    {
        public static OptionsLayoutBase FullLayout { get; } = new OptionsLayoutBase();
    }
}
