// Stand-in for Crystal Reports CrystalDecisions.Shared.TableLogOnInfo, written from this project's callers.
namespace CrystalDecisions.Shared
{
    public class TableLogOnInfo
    {
        public ConnectionInfo ConnectionInfo { get; set; } = new ConnectionInfo();
    }
}
