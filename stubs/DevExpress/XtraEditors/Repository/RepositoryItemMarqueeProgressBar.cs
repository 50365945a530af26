// Stand-in for DevExpress DevExpress.XtraEditors.Repository.RepositoryItemMarqueeProgressBar, written from this project's callers.
namespace DevExpress.XtraEditors.Repository
{
    public class RepositoryItemMarqueeProgressBar : RepositoryItemBaseProgressBar
    {
    }
}
