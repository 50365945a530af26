// Stand-in for DevExpress DevExpress.XtraEditors.Repository.RepositoryItemSearchLookUpEdit, written from this project's callers.
namespace DevExpress.XtraEditors.Repository
{
    public class RepositoryItemSearchLookUpEdit : RepositoryItemGridLookUpEditBase
    {
    }
}
