// Stand-in for DevExpress DevExpress.XtraEditors.Repository.RepositoryItemPopupBase, written from this project's callers.
namespace DevExpress.XtraEditors.Repository
{
    public class RepositoryItemPopupBase : RepositoryItemButtonEdit
    {
    }
}
