// Stand-in for DevExpress DevExpress.XtraEditors.Repository.RepositoryItemGridLookUpEdit, written from this project's callers.
namespace DevExpress.XtraEditors.Repository
{
    public class RepositoryItemGridLookUpEdit : RepositoryItemGridLookUpEditBase
    {
    }
}
