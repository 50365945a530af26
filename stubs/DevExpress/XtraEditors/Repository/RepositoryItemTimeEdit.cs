// Stand-in for DevExpress DevExpress.XtraEditors.Repository.RepositoryItemTimeEdit, written from this project's callers.
namespace DevExpress.XtraEditors.Repository
{
    public class RepositoryItemTimeEdit : RepositoryItemButtonEdit
    {
    }
}
