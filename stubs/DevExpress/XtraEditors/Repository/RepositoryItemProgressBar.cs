// Stand-in for DevExpress DevExpress.XtraEditors.Repository.RepositoryItemProgressBar, written from this project's callers.
namespace DevExpress.XtraEditors.Repository
{
    public class RepositoryItemProgressBar : RepositoryItemBaseProgressBar
    {
        int minimum, maximum = 100, step = 10;

        public int Minimum { get { return minimum; } set { minimum = value; Refresh(); } }
        public int Maximum { get { return maximum; } set { maximum = value; Refresh(); } }
        public int Step { get { return step; } set { step = value; Refresh(); } }
        public System.Drawing.Color EndColor { get; set; }

    }
}
