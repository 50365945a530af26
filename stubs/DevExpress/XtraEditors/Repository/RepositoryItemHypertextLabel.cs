// Stand-in for DevExpress DevExpress.XtraEditors.Repository.RepositoryItemHypertextLabel, written from this project's callers.
namespace DevExpress.XtraEditors.Repository
{
    /// <summary>A read-only label kind for grid cells that show formatted text.</summary>
    public class RepositoryItemHypertextLabel : RepositoryItem
    {
    }
}
