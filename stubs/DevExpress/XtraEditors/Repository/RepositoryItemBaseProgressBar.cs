// Stand-in for DevExpress DevExpress.XtraEditors.Repository.RepositoryItemBaseProgressBar, written from this project's callers.
namespace DevExpress.XtraEditors.Repository
{
    public class RepositoryItemBaseProgressBar : RepositoryItem
    {
        public bool ShowTitle { get; set; }
    }
}
