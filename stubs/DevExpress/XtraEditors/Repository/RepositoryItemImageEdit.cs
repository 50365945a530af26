// Stand-in for DevExpress DevExpress.XtraEditors.Repository.RepositoryItemImageEdit, written from this project's callers.
namespace DevExpress.XtraEditors.Repository
{
    /// <summary>An image editor kind whose image opens in a popup from its button.</summary>
    public class RepositoryItemImageEdit : RepositoryItemPopupBase
    {
    }
}
