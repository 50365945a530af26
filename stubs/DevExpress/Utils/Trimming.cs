// Stand-in for DevExpress DevExpress.Utils.Trimming, written from this project's callers.
namespace DevExpress.Utils
{
    public enum Trimming { Default, None, Character, Word }
}
