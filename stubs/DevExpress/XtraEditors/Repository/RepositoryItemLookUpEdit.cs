// Stand-in for DevExpress DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit, written from this project's callers.
namespace DevExpress.XtraEditors.Repository
{
    public class RepositoryItemLookUpEdit : RepositoryItemLookUpEditBase
    {
    }
}
