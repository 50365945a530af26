// Stand-in for DevExpress DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit, written from this project's callers.
namespace DevExpress.XtraEditors.Repository
{
    /// <summary>An image editor kind; a grid column edited with it shows its values as images.</summary>
    public class RepositoryItemPictureEdit : RepositoryItem
    {
    }
}
